' Implements a date-navigation control with a button panel on the left and two painted strips on
' the right. The upper strip shows twelve months, starting three months before the selected month;
' the lower strip shows every day of the selected month. ButtonsAusrichten must finish the layout
' before ZeichneMonate and ZeichneTage will paint, because both return early while its mNotResize
' flag is set. Each drawing pass records the pixel span of every cell as a Zone; MouseDown stores
' the pointer X and the following Click looks that X up. Each click handler and the Value setter
' pass the selected year, month and day through SetzeDTPicker, which clamps them, syncs the date
' picker and raises ValueCanget.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging


Partial Public Class CalendarNavigate

#Region " Windows-Formular-Designer-Unterstützung "

    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Raised from SetzeDTPicker with the clamped date after every navigation step. It fires even
    ''' when the date did not change.
    ''' </summary>
    Public Event ValueCanget(ByVal NewDate As DateTime)

#End Region

#Region " Steuerelementstruktur "
    ''' <summary>
    ''' One clickable cell of a strip. Number is the month or the day of the month. Jahr is filled
    ''' only for month cells and stays 0 for day cells. X1 and X2 are the cell's horizontal pixel
    ''' span inside its picture box.
    ''' </summary>
    Private Structure Zone
        Public Number As Integer
        Public Jahr As Integer
        Public X1 As Integer
        Public X2 As Integer
    End Structure
#End Region


#Region " Private Variablen "
    ''' <summary>
    ''' Both lists are replaced on every draw and are Nothing until the first draw. The click
    ''' handlers therefore rely on at least one completed drawing pass.
    ''' </summary>
    Private MonArray As ArrayList
    Private TagArray As ArrayList
    ''' <summary>
    ''' 0 means "not set yet": Load and Resize then use a fifth of the control width, and
    ''' ButtonsAusrichten refuses to lay out.
    ''' </summary>
    Private mButtonAreaWidth As Integer = 0
    Private mValue As Date = Today
    ''' <summary>
    ''' Default bounds, which match the widest range the MinDate and MaxDate setters accept.
    ''' </summary>
    Private mMaxDate As Date = DateSerial(2070, 12, 31)
    Private mMinDate As Date = DateSerial(1900, 1, 1)
    Private mCurrentDate As Date = Today
    ''' <summary>
    ''' Field initializers run in declaration order, so these three read mCurrentDate's initial
    ''' value. Setting CurrentDate later does not move the strips.
    ''' </summary>
    Private mAktuellerMonat As Integer = mCurrentDate.Month
    Private mAktuellesJahr As Integer = mCurrentDate.Year
    Private mAktuellerTag As Integer = mCurrentDate.Day
    ''' <summary>
    ''' Click events carry no coordinates, so the MouseDown handlers of both strips store X here for
    ''' the Click handler that follows.
    ''' </summary>
    Private mKlickX As Integer = 0
    Private TagBreite As Integer = 0
    Private MonBreite As Integer = 0
    Private mJahrPlusText As String = "Jahr >"
    Private mJahrMinusText As String = "< Jahr"
    Private mVerlaufColor1 As Color = Color.Gray
    Private mVerlaufColor2 As Color = Color.White
    Private mVerlaufColorAktiv1 As Color = Color.Yellow
    Private mVerlaufColorAktiv2 As Color = Color.Green
    Private mVerlaufMonate As LinearGradientMode = LinearGradientMode.ForwardDiagonal
    Private mVerlaufTage As LinearGradientMode = LinearGradientMode.ForwardDiagonal
    ''' <summary>
    ''' While True, ZeichneMonate and ZeichneTage return at once. It starts True, so nothing is
    ''' painted until ButtonsAusrichten has run to the end.
    ''' </summary>
    Private mNotResize As Boolean = True
    ''' <summary>
    ''' Set once Resize has painted a visible control, so Load does not repeat the work.
    ''' </summary>
    Private mGezeichnet As Boolean = False
    ''' <summary>
    ''' Re-entry guard for the Resize handler while it changes child sizes.
    ''' </summary>
    Private mSameSize As Boolean
#End Region


#Region " Methoden zum Zeichnen "
    ''' <summary>
    ''' Initial layout and paint, unless a Resize event has already drawn everything.
    ''' </summary>
    Private Sub CalendarNavigate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mGezeichnet = False Then
            ' For example, a 600-pixel-wide control gets a 120-pixel button area.
            If mButtonAreaWidth = 0 Then
                mButtonAreaWidth = Me.Width \ 5
            End If
            ButtonsAusrichten()
            ZeichneMonate()
            ZeichneTage()
        End If
    End Sub

    ''' <summary>
    ''' Relayouts and repaints on every size change once the control is visible and large enough.
    ''' </summary>
    Private Sub CalendarNavigate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If mSameSize = True Then Exit Sub
        ' The size thresholds keep the layout from producing zero or negative bitmap sizes in tiny
        ' states.
        If Me.Visible = True And Me.Width > 50 And Me.Height > 10 Then
            mSameSize = True
            If mButtonAreaWidth = 0 Then
                mButtonAreaWidth = Me.Width \ 5
            End If
            ButtonsAusrichten()
            ZeichneMonate()
            ZeichneTage()
            mGezeichnet = True
        End If
        mSameSize = False
    End Sub

    ''' <summary>
    ''' Sizes the button panel and places its children, builds the two year-button images, then
    ''' splits the rest of the width into the month strip on top and the day strip below.
    ''' </summary>
    Private Sub ButtonsAusrichten()
        If mButtonAreaWidth = 0 Then Exit Sub

        ' Setting picMonate's size below raises picMonate_Resize; this flag makes those nested
        ' draw calls return without painting.
        mNotResize = True

        pnlButtons.Width = mButtonAreaWidth
        pnlButtons.Height = Me.Height
        ' With a 120-pixel panel: the date picker takes 0–59, btmZumDatum starts at 60 and is 15
        ' wide, and btmHeute fills 75–119.
        Dim tHalfWidth As Integer = pnlButtons.Width \ 2

        ' Datums-Picker
        With dtPicker
            .BackColor = Me.BackColor
            .Top = pnlButtons.Height - .Height
            .Left = 0
            .Width = tHalfWidth
        End With

        ' Zum-Datum-Button
        With btmZumDatum
            .BackColor = Me.BackColor
            .Top = pnlButtons.Height - .Height
            .Left = tHalfWidth
            .Width = tHalfWidth \ 4
        End With

        ' Heute-Button
        With btmHeute
            .BackColor = Me.BackColor
            .Top = pnlButtons.Height - .Height
            .Left = tHalfWidth + btmZumDatum.Width
            .Width = tHalfWidth - btmZumDatum.Width
        End With

        ' Jahr-Minus-Picturebox
        With picJahrMinus

            .BackColor = Me.BackColor
            .Left = 0
            .Top = 0
            .Width = tHalfWidth
            ' The control must be taller than dtPicker, because the bitmap below is created with
            ' this height and Bitmap rejects a size of zero or less.
            .Height = pnlButtons.Height - dtPicker.Height

            Dim mBmp As New Bitmap(tHalfWidth, pnlButtons.Height - dtPicker.Height)
            Dim mGrafik As Graphics = Graphics.FromImage(mBmp)
            Dim mStift = New Pen(Color.DarkGray)
            mStift.Width = 2
            Dim mRechteck As New Rectangle
            With mRechteck
                .X = 0
                .Y = 0
                .Height = picJahrMinus.Height
                .Width = picJahrMinus.Width
            End With
            Dim mRechteckF As New RectangleF
            With mRechteckF
                .X = 0
                .Y = 0
                .Height = picJahrMinus.Height
                .Width = picJahrMinus.Width
            End With
            ' The gradient runs from VerlaufColor1 to VerlaufColor2 left to right. The plus button
            ' uses the reverse order, so both buttons are lighter toward the middle.
            Dim mLGB As New Drawing2D.LinearGradientBrush(mRechteckF, mVerlaufColor1, mVerlaufColor2, LinearGradientMode.Horizontal)
            mGrafik.FillRectangle(mLGB, mRechteckF)
            Dim mSolidBrush As New SolidBrush(Color.Black)
            Dim mSolidFormat As New StringFormat
            mSolidFormat.Alignment = StringAlignment.Center
            mSolidFormat.LineAlignment = StringAlignment.Center
            mGrafik.DrawRectangle(mStift, mRechteck)
            mGrafik.DrawString(mJahrMinusText, Me.Font, mSolidBrush, mRechteckF, mSolidFormat)
            mSolidFormat.Dispose()
            mSolidBrush.Dispose()
            mLGB.Dispose()
            mStift.Dispose()
            ' The PictureBox keeps the bitmap as its image. Only the Graphics used to paint it is
            ' disposed.
            .Image = mBmp
            mGrafik.Dispose()

        End With

        ' Jahr-Plus-Picturebox
        With picJahrPlus
            .BackColor = Me.BackColor
            .Top = 0
            .Width = tHalfWidth
            .Left = pnlButtons.Width - tHalfWidth
            .Height = pnlButtons.Height - dtPicker.Height

            Dim mBmp As New Bitmap(tHalfWidth, pnlButtons.Height - dtPicker.Height)
            Dim mGrafik As Graphics = Graphics.FromImage(mBmp)
            Dim mStift = New Pen(Color.DarkGray)
            mStift.Width = 2
            Dim mRechteck As New Rectangle
            With mRechteck
                .X = 0
                .Y = 0
                .Height = picJahrPlus.Height
                .Width = picJahrPlus.Width
            End With
            Dim mRechteckF As New RectangleF
            With mRechteckF
                .X = 0
                .Y = 0
                .Height = picJahrPlus.Height
                .Width = picJahrPlus.Width
            End With
            ' Colours are swapped relative to picJahrMinus, so this gradient mirrors it.
            Dim mLGB As New Drawing2D.LinearGradientBrush(mRechteckF, mVerlaufColor2, mVerlaufColor1, LinearGradientMode.Horizontal)
            mGrafik.FillRectangle(mLGB, mRechteckF)
            Dim mSolidBrush As New SolidBrush(Color.Black)
            Dim mSolidFormat As New StringFormat
            mSolidFormat.Alignment = StringAlignment.Center
            mSolidFormat.LineAlignment = StringAlignment.Center
            mGrafik.DrawRectangle(mStift, mRechteck)
            mGrafik.DrawString(mJahrPlusText, Me.Font, mSolidBrush, mRechteckF, mSolidFormat)
            mSolidFormat.Dispose()
            mSolidBrush.Dispose()
            mLGB.Dispose()
            mStift.Dispose()
            .Image = mBmp
            mGrafik.Dispose()

        End With

        ' Monats-Picturebox
        With picMonate
            ' The month strip gets the top half of the height; the day strip below takes the
            ' remainder, so an odd height goes to the days.
            .Left = pnlButtons.Width
            .Height = Me.Height \ 2
            .Width = Me.Width - pnlButtons.Width
            .Top = 0

        End With

        ' Tages-Picturebox
        With picTage
            .Left = pnlButtons.Width
            .Height = Me.Height - picMonate.Height
            .Width = picMonate.Width
            .Top = picMonate.Height

        End With

        ' Drawing is enabled only from here on, after all strip sizes are final.
        mNotResize = False

    End Sub

    ''' <summary>
    ''' Paints twelve month cells and rebuilds MonArray with one Zone per cell, in left-to-right
    ''' order.
    ''' </summary>
    Private Sub ZeichneMonate()
        Dim mX1 As Integer

        'Get Monthwidth
        Dim mNewMonth As Integer
        Dim mNewYear As Integer
        ' Skips painting while layout is running or before the first layout.
        If (mNotResize = True) Then Exit Sub
        If (picMonate.Width <= 0) Or (picMonate.Height <= 0) Then Exit Sub
        '-----
        MonArray = New ArrayList
        MonArray.Clear()
        MonBreite = picMonate.Width \ 12
        ' Remainder pixels go one each to the last cells. Example: width 500 gives MonBreite 41
        ' and mPlus 8, so cells 5 to 12 are 42 wide: 4×41 + 8×42 = 500.
        Dim mPlus As Integer = picMonate.Width - (MonBreite * 12)
        Dim mBMP = New Bitmap(picMonate.Width, picMonate.Height)
        Dim mGrafik = Graphics.FromImage(mBMP)
        'Text in der Mitte des Jahres schreiben oben
        mX1 = 0
        ' The vertical offset that centres one line of text. The Single result is rounded when
        ' stored in the Integer.
        Dim mNewY As Integer = (picMonate.Height / 2) - (mGrafik.MeasureString("O", Me.Font).Height / 2)
        ' Ermittle den Anfang: Es gibt nur 3 Monate rückwärts: Also -3
        mNewMonth = mAktuellerMonat - 3
        mNewYear = mAktuellesJahr
        ' Example: selected month 2 gives −1, which wraps to month 11 of the previous year. The
        ' selected month is therefore always the fourth cell.
        If mNewMonth < 1 Then
            mNewYear = mNewYear - 1
            mNewMonth = 12 + mNewMonth
        End If
        For h As Integer = 1 To 12
            ' The label is the abbreviated month name plus the last two digits of the year, which
            ' needs a four-digit year.
            Dim mMonString As String = MonthName(mNewMonth, True) & " " & mNewYear.ToString.Substring(2, 2)
            Dim mNewZone As New Zone
            With mNewZone
                Dim mrect As Rectangle
                Dim mrectfloat As RectangleF
                .Number = mNewMonth
                .X1 = mX1
                .Jahr = mNewYear
                mrect.X = mX1 - 1
                mrect.Y = 0
                mrect.Height = picMonate.Height
                ' hat die Breite von mPlus eins mehr, ansonsten ist sie entsprechend MonBreite
                If 12 - h < mPlus Then
                    ' The condition becomes true at h = 12 − mPlus + 1 and stays true, because
                    ' both sides drop by one on each step.
                    mPlus = mPlus - 1
                    mrect.Width = MonBreite + 1
                    mrectfloat.Width = mrect.Width - 1
                    mX1 = mX1 + MonBreite + 1
                Else
                    mrect.Width = MonBreite
                    mrectfloat.Width = mrect.Width - 1
                    mX1 = mX1 + MonBreite
                End If
                ' Fragen, ob dieses Monat ein aktuelles ist
                Dim mStift As Pen
                ' Only the month number is compared. Twelve consecutive months contain each number
                ' once, so exactly one cell is highlighted.
                If mNewMonth = mAktuellerMonat Then
                    mStift = New Pen(Color.Black)
                    mStift.Width = 3
                    mrectfloat.X = mrect.X + 1
                    mrectfloat.Y = 1
                    mrectfloat.Height = mrect.Height - 2
                Else
                    mStift = New Pen(Color.DarkGray)
                    mStift.Width = 2
                    mrectfloat.X = mrect.X + 1
                    mrectfloat.Y = 1
                    mrectfloat.Height = mrect.Height - 1
                End If
                ' Adjacent cells share a boundary pixel (X2 of one equals X1 of the next). The
                ' click lookup stops at the first match, so that pixel belongs to the left cell.
                .X2 = .X1 + mrect.Width
                ' The Zone is recorded even if the cell is too narrow to paint, so clicks still
                ' map to it.
                MonArray.Add(mNewZone)
                ' Bitte nicht zeichnen, wenn nicht genug Platz dafür ist
                If mrectfloat.Width > 0 And mrectfloat.Height > 0 Then
                    Dim mLgb As New LinearGradientBrush(mrectfloat, mVerlaufColor2, mVerlaufColor1, mVerlaufMonate)
                    Dim mLgaktiv As New LinearGradientBrush(mrectfloat, mVerlaufColorAktiv1, mVerlaufColorAktiv2, mVerlaufMonate)

                    If mNewMonth = mAktuellerMonat Then
                        mGrafik.FillRectangle(mLgaktiv, mrectfloat)
                    Else
                        mGrafik.FillRectangle(mLgb, mrectfloat)
                    End If
                    Dim mSolidBrush As New SolidBrush(Color.Black)
                    Dim mSolidFormat As New StringFormat
                    mSolidFormat.Alignment = StringAlignment.Center

                    mGrafik.DrawRectangle(mStift, mrect)
                    mrectfloat.Y = mNewY
                    mGrafik.DrawString(mMonString, Me.Font, mSolidBrush, mrectfloat, mSolidFormat)
                    mSolidFormat.Dispose()
                    mSolidBrush.Dispose()
                    mLgaktiv.Dispose()
                    mLgb.Dispose()
                    mStift.Dispose()
                End If
                ' The month moves forward for every zone, drawn or not.
                mNewMonth = mNewMonth + 1
                If mNewMonth > 12 Then
                    mNewMonth = 1
                    mNewYear = mNewYear + 1
                End If
            End With
        Next
        ' The new bitmap is installed before the previous one is disposed, so the box never shows
        ' a disposed image.
        Dim mAltBild As Image = picMonate.Image
        picMonate.Image = mBMP
        If mAltBild IsNot Nothing Then mAltBild.Dispose()
        mGrafik.Dispose()
    End Sub

    ''' <summary>
    ''' Paints one cell per day of the selected month and rebuilds TagArray, using the same
    ''' remainder-pixel scheme as the month strip.
    ''' </summary>
    Private Sub ZeichneTage()
        Dim mX1 As Integer


        If (mNotResize = True) Then Exit Sub
        If (picTage.Width <= 0) Or (picTage.Height <= 0) Then Exit Sub


        ' Get Daywidth
        TagArray = New ArrayList
        TagArray.Clear()
        Dim nDayOfCurYear As Integer = DateTime.DaysInMonth(mAktuellesJahr, mAktuellerMonat)
        ' Uses the month strip's width, which the layout makes equal to this strip's width.
        TagBreite = picMonate.Width \ nDayOfCurYear
        ' Example: width 500 in a 31-day month gives TagBreite 16 and mPlus 4, so days 28 to 31
        ' are 17 pixels wide.
        Dim mPlus As Integer = picMonate.Width - (TagBreite * nDayOfCurYear)
        Dim mBMP = New Bitmap(picTage.Width, picTage.Height)
        Dim mGrafik = Graphics.FromImage(mBMP)
        'Text in der Mitte des Jahres schreiben oben
        mX1 = 1
        ' Vertical centring, measured with a two-digit sample number.
        Dim mNewY As Integer = (picTage.Height / 2) - (mGrafik.MeasureString("23", Me.Font).Height / 2)
        Dim mTextWidth As Single = mGrafik.MeasureString("23", Me.Font).Width
        Dim tFont As Font
        ' If a two-digit day does not fit in a cell, a fixed 6-point face of the same family is
        ' used instead.
        If mTextWidth > TagBreite Then
            tFont = New Font(Me.Font.FontFamily, 6, Me.Font.Style)
        Else : tFont = New Font(Me.Font.FontFamily, Me.Font.Size, Me.Font.Style)
        End If

        For h As Integer = 1 To nDayOfCurYear
            Dim mNewZone As New Zone
            With mNewZone
                Dim mrect As Rectangle
                Dim mrectfloat As RectangleF
                .Number = h
                .X1 = mX1
                mrect.X = mX1 - 1
                mrect.Y = 0
                mrect.Height = picMonate.Height
                ' hat die Breite von mPlus eins mehr, ansonsten ist sie entsprechend TagBreite
                If nDayOfCurYear - h < mPlus Then
                    mPlus = mPlus - 1
                    mrect.Width = TagBreite + 1
                    mrectfloat.Width = mrect.Width - 1
                    mX1 = mX1 + TagBreite + 1
                Else
                    mrect.Width = TagBreite
                    mrectfloat.Width = mrect.Width - 1
                    mX1 = mX1 + TagBreite
                End If
                ' Fragen, ob dieser Tag der aktuelle ist
                Dim mStift As Pen
                ' Only the selected day gets the thick black border and the active gradient.
                If h = mAktuellerTag Then
                    mStift = New Pen(Color.Black)
                    mStift.Width = 3
                    mrectfloat.X = mrect.X + 1
                    mrectfloat.Y = 1
                    mrectfloat.Height = mrect.Height - 2
                Else
                    mStift = New Pen(Color.DarkGray)
                    mStift.Width = 2
                    mrectfloat.X = mrect.X + 1
                    mrectfloat.Y = 1
                    mrectfloat.Height = mrect.Height - 1
                End If
                .X2 = .X1 + mrect.Width
                TagArray.Add(mNewZone)
                If mrectfloat.Width > 0 And mrectfloat.Height > 0 Then
                    Dim mLgb As New LinearGradientBrush(mrectfloat, mVerlaufColor2, mVerlaufColor1, mVerlaufTage)
                    Dim mLgaktiv As New LinearGradientBrush(mrectfloat, mVerlaufColorAktiv1, mVerlaufColorAktiv2, mVerlaufTage)

                    If h = mAktuellerTag Then
                        mGrafik.FillRectangle(mLgaktiv, mrectfloat)
                    Else
                        mGrafik.FillRectangle(mLgb, mrectfloat)
                    End If
                    mGrafik.DrawRectangle(mStift, mrect)
                    Dim mSolidBrush As SolidBrush
                    ' With Sunday as the first day, Weekday returns 1 for Sunday and 7 for
                    ' Saturday, and both are drawn in orange-red.
                    Dim mDayOfWeek As Integer = Weekday(DateSerial(mAktuellesJahr, mAktuellerMonat, h), FirstDayOfWeek.Sunday)
                    If mDayOfWeek = 1 Or mDayOfWeek = 7 Then
                        mSolidBrush = New SolidBrush(Color.OrangeRed)
                    Else : mSolidBrush = New SolidBrush(Color.Black)
                    End If
                    mrectfloat.Y = mNewY
                    Dim mSolidFormat As New StringFormat

                    mSolidFormat.Alignment = StringAlignment.Center

                    mGrafik.DrawString(h.ToString, tFont, mSolidBrush, mrectfloat, mSolidFormat)
                    mSolidFormat.Dispose()
                    mSolidBrush.Dispose()
                    mLgaktiv.Dispose()
                    mLgb.Dispose()
                    mStift.Dispose()
                End If
            End With
        Next
        ' The font is created for this pass only, so it is released here after the loop.
        tFont.Dispose()
        Dim mAltBild As Image = picTage.Image
        picTage.Image = mBMP
        If mAltBild IsNot Nothing Then mAltBild.Dispose()
        mGrafik.Dispose()
    End Sub
#End Region

#Region " Eigenschaften "

    ''' <summary>
    ''' The gradient properties only store values. They take effect on the next repaint of the
    ''' strips, or of the year buttons for VerlaufColor1 and VerlaufColor2.
    ''' </summary>
    Property VerlaufMonate() As LinearGradientMode
        Get
            Return mVerlaufMonate
        End Get
        Set(ByVal Value As LinearGradientMode)
            mVerlaufMonate = Value
        End Set
    End Property

    Property VerlaufTage() As LinearGradientMode
        Get
            Return mVerlaufTage
        End Get
        Set(ByVal Value As LinearGradientMode)
            mVerlaufTage = Value
        End Set
    End Property

    Property VerlaufColorAktiv1() As Color
        Get
            Return mVerlaufColorAktiv1
        End Get
        Set(ByVal Value As Color)
            mVerlaufColorAktiv1 = Value
        End Set
    End Property

    Property VerlaufColorAktiv2() As Color
        Get
            Return mVerlaufColorAktiv2
        End Get
        Set(ByVal Value As Color)
            mVerlaufColorAktiv2 = Value
        End Set
    End Property

    Property VerlaufColor1() As Color
        Get
            Return mVerlaufColor1
        End Get
        Set(ByVal Value As Color)
            mVerlaufColor1 = Value
        End Set
    End Property

    Property VerlaufColor2() As Color
        Get
            Return mVerlaufColor2
        End Get
        Set(ByVal Value As Color)
            mVerlaufColor2 = Value
        End Set
    End Property

    ''' <summary>
    ''' The year-button images pick up the new text only in the next ButtonsAusrichten; the press
    ''' overlay reads it immediately.
    ''' </summary>
    Public Property JahrMinusText() As String
        Get
            Return mJahrMinusText
        End Get
        Set(ByVal Value As String)
            mJahrMinusText = Value

        End Set
    End Property

    Public Property JahrPlusText() As String
        Get
            Return mJahrPlusText
        End Get
        Set(ByVal Value As String)
            mJahrPlusText = Value
        End Set
    End Property

    ''' <summary>
    ''' A value outside 1900–2070 falls back to the lower default rather than being rejected. The
    ''' result is also pushed to dtPicker so both use the same bound.
    ''' </summary>
    Public Property MinDate() As Date
        Get
            Return mMinDate
        End Get
        Set(ByVal Value As Date)
            If Value >= DateSerial(1900, 1, 1) And Value <= DateSerial(2070, 12, 31) Then
                mMinDate = Value
            Else : mMinDate = DateSerial(1900, 1, 1)
            End If
            dtPicker.MinDate = mMinDate
        End Set
    End Property


    ''' <summary>
    ''' A value outside 1900–2070 falls back to the upper default. The picker receives the stored
    ''' bound.
    ''' </summary>
    Public Property MaxDate() As Date
        Get
            Return mMaxDate
        End Get
        Set(ByVal Value As Date)
            If Value <= DateSerial(2070, 12, 31) And Value >= DateSerial(1900, 1, 1) Then
                mMaxDate = Value
            Else : mMaxDate = DateSerial(2070, 12, 31)
            End If
            dtPicker.MaxDate = mMaxDate
        End Set
    End Property

    ''' <summary>
    ''' Changing the width relayouts and repaints at once. Setting 0 makes ButtonsAusrichten return
    ''' without touching the layout.
    ''' </summary>
    Public Property ButtonAreaWidth() As Integer
        Get
            Return (mButtonAreaWidth)
        End Get
        Set(ByVal Value As Integer)
            mButtonAreaWidth = Value
            ' Lays out the buttons and then redraws both strips.
            ButtonsAusrichten()
            ZeichneMonate()
            ZeichneTage()
        End Set
    End Property


    ''' <summary>
    ''' Setting a date moves both strips to it and raises ValueCanget through SetzeDTPicker.
    ''' </summary>
    Public Property Value() As Date
        Get
            Return mValue
        End Get
        Set(ByVal Value As Date)
            mValue = Value
            ' The picker is assigned before any clamping, so the value must already lie within the
            ' picker's own MinDate and MaxDate.
            dtPicker.Value = mValue 'nach der Darstellung muss der Datumspicker aktualisiert werden s.u.
            mAktuellerMonat = mValue.Month
            mAktuellerTag = mValue.Day
            mAktuellesJahr = mValue.Year
            ' The year is clamped here; SetzeDTPicker then clamps the full date and the day.
            If mAktuellesJahr > mMaxDate.Year Then mAktuellesJahr = mMaxDate.Year
            If mAktuellesJahr < mMinDate.Year Then mAktuellesJahr = mMinDate.Year
            SetzeDTPicker()
            ZeichneMonate()
            ZeichneTage()
        End Set
    End Property

    ''' <summary>
    ''' This is only the date that btmHeute jumps to. Changing it does not repaint or change the
    ''' selection.
    ''' </summary>
    Public Property CurrentDate() As Date
        Get
            Return mCurrentDate
        End Get
        Set(ByVal Value As Date)
            mCurrentDate = Value
        End Set
    End Property

#End Region


#Region " Ereignischs-Prozeduren "

    ''' <summary>
    ''' A size change of the month strip repaints both strips. During ButtonsAusrichten these calls
    ''' do nothing because of mNotResize.
    ''' </summary>
    Private Sub picMonate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMonate.Resize
        ZeichneMonate()
        ZeichneTage()
    End Sub

    ''' <summary>
    ''' Stores the X position that picTage_Click looks up.
    ''' </summary>
    Private Sub picTage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTage.MouseDown
        mKlickX = e.X
    End Sub


    Private Sub picMonate_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMonate.MouseDown
        mKlickX = e.X
    End Sub


    ''' <summary>
    ''' Selects the day whose cell contains the stored X. Outside every cell the day stays
    ''' unchanged, but the strip is still repainted and the event still fires.
    ''' </summary>
    Private Sub picTage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTage.Click
        Dim tmpZone As Zone
        For Each tmpZone In TagArray
            If mKlickX >= tmpZone.X1 And mKlickX <= tmpZone.X2 Then
                mAktuellerTag = (tmpZone.Number)
                Exit For
            End If
        Next
        ZeichneTage()
        SetzeDTPicker()
    End Sub

    ''' <summary>
    ''' The clicked cell supplies both month and year, so a cell left of January selects the
    ''' previous year. The strip is then redrawn with that month as the fourth cell.
    ''' </summary>
    Private Sub picMonate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMonate.Click
        Dim tmpZone As Zone
        For Each tmpZone In MonArray
            If mKlickX >= tmpZone.X1 And mKlickX <= tmpZone.X2 Then
                mAktuellerMonat = (tmpZone.Number)
                mAktuellesJahr = tmpZone.Jahr
                Exit For
            End If
        Next
        ' Muss geprüft werden
        If mAktuellesJahr > mMaxDate.Year Then mAktuellesJahr = mMaxDate.Year
        If mAktuellesJahr < mMinDate.Year Then mAktuellesJahr = mMinDate.Year
        ' Der Tag darf nicht über das Monatsende hinausgehen
        If mAktuellerTag > DateTime.DaysInMonth(mAktuellesJahr, mAktuellerMonat) Then mAktuellerTag = DateTime.DaysInMonth(mAktuellesJahr, mAktuellerMonat)
        ' Example: day 31 and a click on a 30-day month leaves day 30 selected in the new month.
        ZeichneMonate()
        ZeichneTage()
        SetzeDTPicker()
    End Sub

    ''' <summary>
    ''' Moves the strips to the date currently shown in the picker.
    ''' </summary>
    Private Sub btmZumDatum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmZumDatum.Click
        mAktuellesJahr = dtPicker.Value.Year
        mAktuellerMonat = dtPicker.Value.Month
        mAktuellerTag = dtPicker.Value.Day
        If mAktuellesJahr > mMaxDate.Year Then mAktuellesJahr = mMaxDate.Year
        If mAktuellesJahr < mMinDate.Year Then mAktuellesJahr = mMinDate.Year
        ZeichneMonate()
        ZeichneTage()
        SetzeDTPicker()
    End Sub

    ''' <summary>
    ''' Jumps to CurrentDate, clamped like every other navigation path.
    ''' </summary>
    Private Sub btmHeute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmHeute.Click
        mAktuellesJahr = mCurrentDate.Year
        mAktuellerMonat = mCurrentDate.Month
        mAktuellerTag = mCurrentDate.Day
        If mAktuellesJahr > mMaxDate.Year Then mAktuellesJahr = mMaxDate.Year
        If mAktuellesJahr < mMinDate.Year Then mAktuellesJahr = mMinDate.Year
        ZeichneMonate()
        ZeichneTage()
        SetzeDTPicker()
    End Sub


    ''' <summary>
    ''' The single path that turns the year, month and day fields into a valid date. It clamps them,
    ''' writes any change back, updates the picker and raises ValueCanget.
    ''' </summary>
    Private Sub SetzeDTPicker()
        ' Hier soll der Wert des DatesPicker erneut gesetzt werden
        ' Es kann sein, dass das ausgewählte Datum noch größer als das Max-Datum ist
        If mAktuellesJahr > mMaxDate.Year Then mAktuellesJahr = mMaxDate.Year
        If mAktuellesJahr < mMinDate.Year Then mAktuellesJahr = mMinDate.Year
        ' Der Tag darf nicht über das Monatsende hinausgehen
        If mAktuellerTag > DateTime.DaysInMonth(mAktuellesJahr, mAktuellerMonat) Then mAktuellerTag = DateTime.DaysInMonth(mAktuellesJahr, mAktuellerMonat)
        ' The day has already been limited to the month length, so DateSerial gets a real day.
        ' Example: day 31 in February becomes 28 or 29.
        Dim tDatum As Date = DateSerial(mAktuellesJahr, mAktuellerMonat, mAktuellerTag)
        If tDatum > mMaxDate Then tDatum = mMaxDate
        If tDatum < mMinDate Then tDatum = mMinDate
        ' The clamping against the full dates can change month and day as well, so all three
        ' fields are refreshed from the result.
        mAktuellesJahr = tDatum.Year
        mAktuellerMonat = tDatum.Month
        mAktuellerTag = tDatum.Day
        dtPicker.Value = tDatum
        ' mValue is read back from the picker, so the stored value and the one shown always match.
        mValue = dtPicker.Value
        RaiseEvent ValueCanget(mValue)
    End Sub

    ''' <summary>
    ''' Lays a label with the button text over the year button as pressed feedback. Refresh paints
    ''' it right away, before the mouse is released.
    ''' </summary>
    Private Sub picJahrPlus_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picJahrPlus.MouseDown
        ' Visualisierung
        With lblDummy
            .Left = picJahrPlus.Left
            .Top = picJahrPlus.Top
            .Width = picJahrPlus.Width
            .Height = picJahrPlus.Height
            .Text = mJahrPlusText
            .BringToFront()
            .Visible = True
        End With
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' The year step happens on release, not on click. It is followed by SetzeDTPicker and then by
    ''' both draws.
    ''' </summary>
    Private Sub picJahrPlus_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picJahrPlus.MouseUp
        mAktuellesJahr = mAktuellesJahr + 1
        ' Hier soll der Wert des DatesPicker erneut gesetzt werden
        ' Es kann sein, dass das ausgewählte Datum noch größer als das Max-Datum ist
        If mAktuellesJahr > mMaxDate.Year Then mAktuellesJahr = mMaxDate.Year
        If mAktuellesJahr < mMinDate.Year Then mAktuellesJahr = mMinDate.Year
        ' SetzeDTPicker runs before the draws, so a day like February 29 is already fitted to the
        ' new year when the strips are painted.
        SetzeDTPicker()
        ZeichneMonate()
        ZeichneTage()
        lblDummy.Visible = False
    End Sub

    ''' <summary>
    ''' Same pressed feedback as the plus button, using the minus text.
    ''' </summary>
    Private Sub picJahrMinus_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picJahrMinus.MouseDown
        ' Visualisierung
        With lblDummy
            .Left = picJahrMinus.Left
            .Top = picJahrMinus.Top
            .Width = picJahrMinus.Width
            .Height = picJahrMinus.Height
            .Text = mJahrMinusText
            .BringToFront()
            .Visible = True
        End With
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Goes back one year. SetzeDTPicker also clamps to MaxDate, so only the lower year bound needs
    ''' checking here.
    ''' </summary>
    Private Sub picJahrMinus_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picJahrMinus.MouseUp
        mAktuellesJahr = mAktuellesJahr - 1
        If mAktuellesJahr < mMinDate.Year Then mAktuellesJahr = mMinDate.Year
        SetzeDTPicker()
        ZeichneMonate()
        ZeichneTage()
        lblDummy.Visible = False
    End Sub


#End Region

End Class
