Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Xunit

Public Class UniNumTests

    Private Const WM_CHAR As Integer = &H102

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
    End Sub

    ' Types each character as the window system would: a WM_CHAR message to the inner TextBox runs
    ' its KeyPress handlers and, unless one of them refuses the key, inserts the character.
    Private Shared Sub Tippe(ByVal u As Global.UniNum.UniNum, ByVal s As String)
        Dim tb As TextBox = CType(u.Controls(0), TextBox)
        Dim wndProc As MethodInfo = GetType(TextBox).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each ch As Char In s
            Dim m As Message = Message.Create(tb.Handle, WM_CHAR, New IntPtr(AscW(ch)), IntPtr.Zero)
            wndProc.Invoke(tb, New Object() {m})
        Next
    End Sub

    ' Leaving the box: the TextBox raises Validating.
    Private Shared Function Verlasse(ByVal u As Global.UniNum.UniNum) As System.ComponentModel.CancelEventArgs
        Dim e As New System.ComponentModel.CancelEventArgs
        GetType(Control).GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(u.Controls(0), New Object() {e})
        Return e
    End Function

    <Fact>
    Public Sub TypedNumberGivesValueInSetFormat()
        Dim u As New Global.UniNum.UniNum
        u.FormatString = "currency"
        u.Inputstyl = Global.UniNum.UniNum.Inputstyls.Dezimal
        Dim gesehen As Double = -1
        AddHandler u.Validating, Sub(s, e) gesehen = CType(s, Global.UniNum.UniNum).Value

        Tippe(u, "1234,5")
        Verlasse(u)

        Assert.Equal(1234.5R, u.Value)
        Assert.Equal(1234.5R.ToString("C", New CultureInfo("de-DE")), u.Text)
        Assert.Equal(1234.5R, gesehen)
    End Sub

    <Fact>
    Public Sub KeysPassOnlyWhatTheStyleAllows()
        Dim dez As New Global.UniNum.UniNum With {.Inputstyl = Global.UniNum.UniNum.Inputstyls.Numerisch}
        ' A letter and the group separator are refused; only one decimal separator is taken.
        Tippe(dez, "1a2.3,4,5")
        Assert.Equal("123,45", dez.Text)
        Assert.Equal(123.45R, dez.Value)

        Dim ganz As New Global.UniNum.UniNum With {.Inputstyl = Global.UniNum.UniNum.Inputstyls.Int}
        Tippe(ganz, "7,5")
        Assert.Equal("75", ganz.Text)

        ' Text that is no number is cleared on leave, and the value is 0.
        Dim leer As New Global.UniNum.UniNum
        Tippe(leer, "-")
        Verlasse(leer)
        Assert.Equal("", leer.Text)
        Assert.Equal(0R, leer.Value)
    End Sub

    <Fact>
    Public Sub MaxLengthLimitsTyping()
        Dim u As New Global.UniNum.UniNum With {.MaxLength = 3}
        Tippe(u, "12345")
        Assert.Equal("123", u.Text)
        Assert.Equal(123R, u.Value)
    End Sub

End Class
