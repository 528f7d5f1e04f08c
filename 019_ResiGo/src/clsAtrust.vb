' Measures the drawn size of a text string and drives the fiscal signature receipts kept in the
' FISKAL, FiskalSTATUS and Bills tables. clsatrust compares stored yyyyMM month stamps with a new
' date to decide when to create monthly or yearly zero receipts, and when to write a backup every
' three months. Each receipt goes through the same chain: reservation, then guest, then a
' zero-balance account, then the signature form. For the collective receipt, the list of failed,
' untransferred bills must be loaded first; only after the signature succeeds are those bills
' marked transferred.
Imports System.IO
Imports Newtonsoft.Json
Imports RKAesIcm

''' <summary>
''' The size is measured once, in the constructor, using a throwaway bitmap that only supplies a
''' Graphics context; later reads return the stored value.
''' </summary>
Friend Class clSchriftGroesse
    Private stringSize As New SizeF
    Friend Sub New(Text As String, TextFont As Font)

        Dim b As New Bitmap(1000, 300)

        Dim g As Graphics = Graphics.FromImage(b)
        ' MeasureString gets no layout rectangle here, so the 1000x300 bitmap does not limit the
        ' measured size.
        stringSize = g.MeasureString(Text, TextFont)
        b.Dispose()
        g.Dispose()

    End Sub

    Public ReadOnly Property Width As Integer
        Get
            ' ToSize truncates the float width, and 5 pixels are added: a measured width of 87.6
            ' gives 87 + 5 = 92.
            Return stringSize.ToSize.Width + 5
        End Get
    End Property
    Public ReadOnly Property Height As Integer
        Get
            ' Height is truncated the same way but gets no extra pixels.
            Return stringSize.ToSize.Height
        End Get
    End Property
End Class
Public Class clsFikal
    Private mBillNr As String = ""
    Private mBilldate As DateTime
    Public Property BillNr As String
        Get
            Return mBillNr
        End Get
        Set(value As String)
            mBillNr = value
        End Set
    End Property
    Public Property Billdate As DateTime
        Get
            Return mBilldate
        End Get
        Set(value As DateTime)
            mBilldate = value
        End Set
    End Property
End Class
Public Class clsatrust

    ''' <summary>
    ''' Filled by GetAllBillsWithFailure and read by SetAllFailureToComplete and
    ''' ErstelleSammelBeleg; it stays Nothing until the first fill.
    ''' </summary>
    Dim listbill As List(Of clsFikal)
    ''' <summary>
    ''' Holds the previous LASTAUTONULLBELEG value, saved just before a new monthly or yearly
    ''' receipt replaces it.
    ''' </summary>
    Private mLetzterMonat As String = ""
    ''' <summary>
    ''' Creates the list on first use and empties it on later calls, so refilling never duplicates
    ''' bills.
    ''' </summary>
    Private Sub CheckList()
        If IsNothing(listbill) Then
            listbill = New List(Of clsFikal)
        Else
            listbill.Clear()
        End If
    End Sub
    Private Sub GetAllBillsWithFailure()
        CheckList()
        Dim r As OleDb.OleDbDataReader
        ' Selects bills whose FiskalStatus is not 0 and whose transfer flag is still false, sorted
        ' by BillNrInt so the first and last entries give the bill range.
        Dim anweisung = Fl.ImplantSQL("Select BillNr,Billdate FROM Bills Where FiskalStatus<>{#} AND FISKALSTATUSUEBERTRAGEN={!} ORDER BY BillNrInt", {0, False})
        r = Con.ReaderRead(anweisung)
        While r.Read
            Dim t As New clsFikal

            t.BillNr = Fl.GetValue(0, r)
            t.Billdate = Fl.GetDate(1, r)
            listbill.Add(t)
        End While
        Con.ReaderClos(r)

    End Sub

    ''' <summary>
    ''' Must run after GetAllBillsWithFailure, because it walks listbill and issues one UPDATE per
    ''' bill.
    ''' </summary>
    Private Sub SetAllFailureToComplete()

        For Each l In listbill
            Dim anweisung = Fl.ImplantSQL("UPDATE Bills SET FISKALSTATUSUEBERTRAGEN={!} WHERE BillNr={$}", {True, l.BillNr})
            Con.ExecuteNQ(anweisung)
        Next

    End Sub

    Private Function GetBillSignatur(pBillnr As String) As String

        Dim anweisung = Fl.ImplantSQL("SELECT FROM Barsummenlist WHERE Billnr={$}", {pBillnr})
        Return Con.ExecuteSCString(anweisung)

    End Function
    Public Property LetzterMonat As String
        Get
            Return mLetzterMonat
        End Get
        Set(value As String)
            mLetzterMonat = value
        End Set
    End Property
    Public Function ErstelleMonatsBeleg(pNeuesDatum As Date) As Boolean
        Dim ne As Boolean = False
        ' Despite its name, this variable holds the stored yyyyMM month string, not an SQL
        ' statement.
        Dim anweisung As String = Con.ExecuteSCString("SELECT LASTAUTONULLBELEG FROM FISKAL")

        ' A non-numeric stored value starts the receipt check instead of creating anything, and
        ' the function returns False.
        If IsNumeric(anweisung) Then
            ' Any length other than 6 skips everything and returns False.
            If anweisung.Length = 6 Then
                Dim alterMonat = anweisung.Substring(0, 4) & anweisung.Substring(4, 2)
                ' PadLeft makes the month two digits (month 4 becomes "04"), so both strings have
                ' the same yyyyMM shape.
                Dim neuerMonat = (pNeuesDatum.Year.ToString) & (pNeuesDatum.Month).ToString.PadLeft(2, "0")
                ' The result is True whenever the months differ, even when the new date is
                ' earlier; only a later month creates a receipt.
                If alterMonat <> neuerMonat Then ne = True
                If IsNumeric(alterMonat) And IsNumeric(neuerMonat) Then
                    ' Comparing yyyyMM as integers works across a year change: Y+1 followed by 01
                    ' is larger than Y followed by 12.
                    If CInt(neuerMonat) > CInt(alterMonat) Then ' Nullbeleg erstellen
                        ne = True
                        mLetzterMonat = anweisung
                        ' Each save must come before the next object is built, because the guest
                        ' needs the reservation number and the account needs the guest ID.
                        Dim r As New ClsReservierung
                        r.Kurzname = "**NULLBELEG**"
                        r.SaveReservierung()

                        Dim g As New ClsGast
                        g.ReservierungsNr = r.ReservierungsNr

                        ' A year above the stored year makes this a yearly receipt; otherwise it
                        ' is a monthly one.
                        If pNeuesDatum.Year > CInt(anweisung.Substring(0, 4)) Then
                            g.Name1 = "**JAHRESBELEG**"
                        Else
                            g.Name1 = "**MONATSBELEG**"
                        End If
                        g.SaveGast(False)
                        Dim k As New ClsKonto
                        k.GastID = g.GastID
                        k.Saldo = 0
                        k.BillNr = ""
                        k.SaveKonto(True)
                        Dim b As New ClsBill(k.KontoNr)
                        Dim nf As New FrmSignaturbeleg(True, True)
                        Dim ustr As String = ""
                        If pNeuesDatum.Year > CInt(anweisung.Substring(0, 4)) Then
                            ustr = "**JAHRESBELEG**"
                            nf.Name = "**JAHRESBELEG**"
                            nf.StarteRechnung(k.KontoNr, True, "**JAHRESBELEG**")
                            ' When signature failure mode is active, the method returns False
                            ' before updating LASTAUTONULLBELEG, so the next call sees the old
                            ' month and tries the yearly receipt again.
                            If Fl.Signatur_AusfallAktiv() Then
                                Return False
                            End If

                        Else
                            ustr = "**MONATSBELEG**"
                            nf.Name = "**MONATSBELEG**"
                            nf.StarteRechnung(k.KontoNr, True, "**MONATSBELEG**")
                        End If
                        ' A yearly receipt updates the stored month only if the form reports no
                        ' signature failure; a monthly receipt always updates it.
                        If ustr = "**JAHRESBELEG**" Then
                            If nf.SignatureAusfall = False Then
                                Dim LastAutonullAnweisung = Fl.ImplantSQL("UPDATE FISKAL SET LASTAUTONULLBELEG={$}", {neuerMonat})
                                Con.ExecuteNQ(LastAutonullAnweisung)
                            End If

                        Else

                            Dim LastAutonullAnweisung = Fl.ImplantSQL("UPDATE FISKAL SET LASTAUTONULLBELEG={$}", {neuerMonat})
                            Con.ExecuteNQ(LastAutonullAnweisung)
                        End If
                    End If
                End If

            End If
        Else
            Fl.Signature_StartBelegPrüfung(True)
        End If
        Return ne
    End Function
    ''' <summary>
    ''' Writes a backup once the stored LastBackupBeleg month plus 3 months is on or before the new
    ''' date; stored Y01 gives a threshold of the 1st of Y04. The stored month is not updated here.
    ''' </summary>
    Public Sub ErstelleMonatsBackup(pNeuesDatum As Date)

        Dim anweisung = "SELECT LastBackupBeleg FROM FISKAL"
        Dim anw As String = Con.ExecuteSCString(anweisung)

        Dim ab As Integer = 3
        Dim jahr As String = anw.Substring(0, 4)
        Dim mo As String = anw.Substring(4, 2)
        Dim d As DateTime = New DateTime(CInt(jahr), CInt(mo), 1)
        d = d.AddMonths(ab)


        If d <= pNeuesDatum Then
            Dim pfad As String = ""
            anweisung = ("SELECT savedate,savelast,backuppath FROM Fiskal")
            Dim r As OleDb.OleDbDataReader = Con.ReaderRead(anweisung)
            ' If several rows come back, the backup path from the last row wins.
            While r.Read
                pfad = Fl.GetValue(2, r)
            End While
            Con.ReaderClos(r)
            ' Date parts are joined without zero padding, for example _4_7_ rather than _04_07_.
            Dim pname = "ResiGo_Signatur_" & pNeuesDatum.Year & "_" & pNeuesDatum.Month & "_" & pNeuesDatum.Day & "_" & pNeuesDatum.Hour & "_" & pNeuesDatum.Minute & "_" & pNeuesDatum.Second & ".fbk"
            Fl.BackUp(pfad, pname, True, True)

        End If

    End Sub
    ''' <summary>
    ''' Works like ErstelleMonatsBackup, but also sets a starting value, falls back to a configured
    ''' path, exports signatures and records the month of the backup.
    ''' </summary>
    Public Sub ErstelleSignaturSicherung(pNeuesDatum As Date)

        Dim anweisung = "SELECT LastBackupBeleg FROM FISKAL"
        Dim anw As String = Con.ExecuteSCString(anweisung)

        ' A value that is not 6 characters long is set to the previous month and saved, so the
        ' first backup falls due two months after the new date's month: a date in month 5 stores
        ' 04, and the threshold is the 1st of month 7.
        If anw.Length <> 6 Then
            Dim t As DateTime = pNeuesDatum.AddMonths(-1)
            anw = (t.Year.ToString) & (t.Month.ToString.PadLeft(2, "0"))
            anweisung = Fl.ImplantSQL("UPDATE Fiskal SET LastBackupBeleg={$}", {anw})
            Con.ExecuteNQ(anweisung)
        End If

        Dim ab As Integer = 3
        Dim jahr As String = anw.Substring(0, 4)
        Dim mo As String = anw.Substring(4, 2)
        Dim d As DateTime = New DateTime(CInt(jahr), CInt(mo), 1)
        d = d.AddMonths(ab)

        If d <= pNeuesDatum Then
            Dim pfad As String = ""
            anweisung = ("SELECT savedate,savelast,backuppath FROM Fiskal")
            Dim r As OleDb.OleDbDataReader = Con.ReaderRead(anweisung)
            While r.Read
                pfad = Fl.GetValue(2, r)
            End While
            Con.ReaderClos(r)
            ' When the directory is missing, the configured path is used; if reading it throws,
            ' the error is flagged and the old path is kept.
            If New DirectoryInfo(pfad).Exists = False Then
                Try
                    pfad = Cnf.SicherungsPfad
                Catch ex As Exception
                    gbl_ErrorBehandelt = True
                End Try
            End If
            Dim pname As String = ""

            ' The file extension depends on the database type: .bak for SQL Server, .mdb
            ' otherwise.
            If Con.SQLServer = True Then
                pname = "ResiGO_Signatur_" & pNeuesDatum.Year & "_" & pNeuesDatum.Month & "_" & pNeuesDatum.Day & "_" & pNeuesDatum.Hour & "_" & pNeuesDatum.Minute & "_" & pNeuesDatum.Second & ".bak"
            Else
                pname = "ResiGO_Signatur_" & pNeuesDatum.Year & "_" & pNeuesDatum.Month & "_" & pNeuesDatum.Day & "_" & pNeuesDatum.Hour & "_" & pNeuesDatum.Minute & "_" & pNeuesDatum.Second & ".mdb"

            End If

            Fl.BackUp(pfad, pname, True, True)
            ' A failed export only shows a message, and the month update below still runs.
            Try
                Fl.SignaturExport("ResiGo_Signatur_Export")
            Catch ex As Exception
                Mel.Message(ex.Message)
                gbl_ErrorBehandelt = True
            End Try
            ' Recording the backup's own month starts the next three-month interval from here.
            Dim aktMonat As String = pNeuesDatum.Month.ToString
            anweisung = Fl.ImplantSQL("UPDATE Fiskal SET LastBackupBeleg={$}", {pNeuesDatum.Year.ToString & aktMonat.PadLeft(2, "0")})
            Con.ExecuteNQ(anweisung)

        End If


    End Sub
    ''' <summary>
    ''' Uses the same reservation, guest and account chain as the monthly receipt, but opens the
    ''' form with False as its second argument and writes no FISKAL update afterwards.
    ''' </summary>
    Public Sub ErstelleNullbeleg()
        Dim r As New ClsReservierung
        r.Kurzname = "**NULLBELEG**"
        r.SaveReservierung()
        Dim g As New ClsGast
        g.ReservierungsNr = r.ReservierungsNr
        g.Name1 = "**NULLBELEG**"
        g.SaveGast(False)
        Dim k As New ClsKonto
        k.GastID = g.GastID
        k.Saldo = 0
        k.BillNr = ""
        k.SaveKonto(True)


        Dim b As New ClsBill(k.KontoNr)

        Dim nf As New FrmSignaturbeleg(True, False)
        nf.Name = "**NULLBELEG**"
        nf.StarteRechnung(k.KontoNr, True, "**NULLBELEG**")
    End Sub
    ''' <summary>
    ''' The label lists the first and last failed bill numbers without their first three characters,
    ''' so ABC0100 and ABC0150 give "0100 bis 0150" (with "bis" translated).
    ''' </summary>
    Public Sub ErstelleSammelBeleg()
        GetAllBillsWithFailure()
        Dim itemstr As String = ""

        If Not IsNothing(listbill) Then
            If listbill.Count > 0 Then
                Dim von = listbill(0)
                Dim bis = listbill(listbill.Count - 1)
                ' Substring(3) needs bill numbers of at least three characters.
                itemstr = von.BillNr.Substring(3) & " " & Mu.TransText("bis") & " " & bis.BillNr.Substring(3)
            End If
        End If

        Dim name = "**SAMMELBELEG**"
        If itemstr <> "" Then name &= vbNewLine & itemstr
        Dim r As New ClsReservierung
        r.Kurzname = "**NULLBELEG**"
        r.SaveReservierung()
        Dim g As New ClsGast
        g.ReservierungsNr = r.ReservierungsNr
        ' Unlike the other receipts, this guest gets no Name1.
        g.SaveGast(False)
        Dim k As New ClsKonto
        k.GastID = g.GastID
        k.Saldo = 0
        k.BillNr = ""
        k.SaveKonto(True)


        Dim b As New ClsBill(k.KontoNr)

        Dim nf As New FrmSignaturbeleg(True, True)
        nf.Name = "**SAMMELBELEG**"
        nf.StarteRechnung(k.KontoNr, True, name)
        ' Only a successful signature marks the bills as transferred, clears the Sammelbeleg flag
        ' and writes the log entry; after a failure the same bills are picked up again next time.
        If nf.SignatureAusfall = False Then
            SetAllFailureToComplete()
            Dim Anweisung = Fl.ImplantSQL("UPDATE FiskalSTATUS SET Sammelbeleg={!}", {False})
            Con.ExecuteNQ(Anweisung)
            Dim n As New clsSignaturMessage
            n.SchreibeEintrag(name, "", clsSignaturMessage.eSignaturMessage.Sammelbeleg, True)
        End If


    End Sub
    Public Function IsSammelBeleg() As Boolean
        Dim r As Integer = Con.ExecuteSCInt("SELECT Sammelbeleg FROM FiskalSTATUS")
        ' Any non-zero value counts as set.
        Return (r <> 0)

    End Function
    Public Function IsAusfallBeleg() As Boolean
        Dim r As Integer = Con.ExecuteSCInt("SELECT Status FROM FiskalSTATUS")
        Return (r <> 0)
    End Function


    ''' <summary>
    ''' Keeps the first two characters, inserts "##" and appends the rest as an integer without
    ''' leading zeros: AB0042 becomes AB##42. The rest must be numeric, or CInt throws.
    ''' </summary>
    Private Function Verkuerzung(ptest As String) As String
        Return ptest.Substring(0, 2) & "##" & CInt((ptest.Substring(2))).ToString
    End Function
End Class
