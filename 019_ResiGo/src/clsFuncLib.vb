Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports Spire.Barcode
Imports System.Drawing.Imaging

Friend Class ClsFuncLib
    Dim mFillTestString As String
    ''' <summary>
    ''' Holds whether statements are built for SQL Server rather than Access. It is copied from
    ''' Con.SQLServer when the object is created and can be changed later through the SQLServer
    ''' property. ImplantSQL, ImplantSQLAccess and SQLDateTimeTest read it to choose boolean
    ''' literals and date syntax.
    ''' </summary>
    Dim mSQLServer As Boolean = Con.SQLServer

    ''' <summary>
    ''' Stored as an integer in Companys.SignaturUnitOperator and read back by
    ''' TSE_GetSignaturProvider. The members take the default values 0, 1 and 2 in the order listed.
    ''' </summary>
    Public Enum eTSEprovider
        cryptovision
        Swissbit
        EPSON
    End Enum

    ''' <summary>
    ''' Stored as an integer in Companys.SignaturUnit: None is 0, SignaturAT is 1 and SignaturDE is
    ''' 2. TSE_GetSignaturUnitCompany returns it, and SignaturBistDuDa and Send_ConnectionCommand
    ''' branch on it.
    ''' </summary>
    Public Enum eSignaturUnit
        None
        SignaturAT
        SignaturDE
    End Enum

    ''' <summary>
    ''' Chooses the target table in Get_MessageDB: SignaturAT maps to FiskalMessage and SignaturDE
    ''' maps to SignaturDEProtokoll.
    ''' </summary>
    Public Enum eSignaturProtokollDB
        SignaturAT
        SignaturDE
    End Enum
    ''' <summary>
    ''' Read from Fiskal.Fiskaltyp by Schreibe_TSEEintrag and written as an integer into the
    ''' protocol row.
    ''' </summary>
    Public Enum eSignierTyp
        Kein
        Fiskaltrust
        Atrust
    End Enum


    ''' <summary>
    ''' Busy-waits for the given number of seconds and calls DoEvents on each pass, so the window
    ''' keeps repainting and handling input meanwhile. This also means other UI handlers can run
    ''' during the wait. DateAndTime.Timer counts seconds since midnight and drops back to zero at
    ''' midnight, so the whole wait is skipped from 23:59:55 on. Without that guard the loop could
    ''' chase a target that Timer never reaches after it wraps.
    ''' </summary>
    Friend Sub waitSeconds(ByVal Second As Single)
        Dim waitTime As Double
        Dim timeNow As Date
        timeNow = TimeOfDay
        If timeNow < #11:59:55 PM# Then
            ' The target is an absolute Timer value. For example, a call with 0.2 at Timer 36000.0
            ' loops until Timer reaches 36000.2.
            waitTime = DateAndTime.Timer + Second
            Do While DateAndTime.Timer < waitTime
                System.Windows.Forms.Application.DoEvents()
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Counts occurrences of Find in Text using the given comparison. Each search restarts one
    ''' character after the previous hit, so overlapping matches are counted: "aaaa" with "aa" gives
    ''' 3. A missing or empty Find returns -1 so it cannot loop forever. A Nothing Text throws from
    ''' IndexOf.
    ''' </summary>
    Public Function StringCount(Text As String, Find As String, CompareType As StringComparison) As Integer

        If IsNothing(Find) OrElse Find.Length = 0 Then Return -1

        Dim Count As Integer = 0
        Dim Index As Integer = -1

        Do
            ' The first pass searches from index 0 because Index starts at -1.
            Index = Text.IndexOf(Find, Index + 1, CompareType)

            If Index >= 0 Then Count += 1

        Loop While Index >= 0

        Return Count

    End Function
    ''' <summary>
    ''' Reads a column of any type as text and returns "" for DBNull. DateTime columns are rendered
    ''' with ToShortDateString in the current culture, so the text varies with the regional
    ''' settings. Every other type uses its own ToString. If the date conversion throws, the error
    ''' flag is set and "" is returned.
    ''' </summary>
    Friend Function GetValue(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As String
        Dim mystring As String

        mystring = ""

        If Not IsDBNull(DataOj(Index)) Then
            If DataOj.GetFieldType(Index).ToString = "System.DateTime" Then
                Try
                    mystring = CDate(DataOj.GetValue(Index)).ToShortDateString
                Catch ex As Exception
                    gbl_ErrorBehandelt = True
                    mystring = ""
                End Try
            Else
                mystring = DataOj.GetValue(Index).ToString
            End If
            If IsNothing(mystring) Then mystring = ""
        End If

        Return mystring
    End Function

    ''' <summary>
    ''' Uses the typed GetString, which requires the column to be a text column; any other type
    ''' throws. Use the by-name overload for columns of other types, because it goes through
    ''' ToString instead.
    ''' </summary>
    Friend Function GetString(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As String
        Dim mystring As String

        mystring = ""

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj.GetString(Index)
            If IsNothing(mystring) Then mystring = ""
        End If

        Return mystring
    End Function
    ''' <summary>
    ''' Looks the column up by name and converts it with ToString, so it also accepts numeric and
    ''' date columns. DBNull becomes "".
    ''' </summary>
    Friend Function GetString(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As String
        Dim mystring As String

        mystring = ""

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName).ToString
            If IsNothing(mystring) Then mystring = ""
        End If

        Return mystring
    End Function
    ''' <summary>
    ''' Tries a 32-bit read first. If the provider reports a 16-bit column, GetInt32 throws and the
    ''' 16-bit read is used instead. Any other column type makes the second read throw out of the
    ''' function. DBNull gives 0.
    ''' </summary>
    Friend Function GetInt(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Integer
        Dim mystring As Integer

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            Try
                mystring = DataOj.GetInt32(Index)
            Catch ex As Exception
                gbl_ErrorBehandelt = True
                mystring = DataOj.GetInt16(Index)
            End Try
        End If
        Return mystring
    End Function
    ''' <summary>
    ''' Requires a 16-bit column and widens it to Integer. DBNull gives 0.
    ''' </summary>
    Friend Function GetInt16(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Integer
        Dim mystring As Integer

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj.GetInt16(Index)
        End If
        Return mystring
    End Function

    ''' <summary>
    ''' The by-name overloads assign the Object straight to the typed result, so Visual Basic's
    ''' implicit conversion applies instead of a typed getter. A Decimal 2.5 becomes 2 and 3.5
    ''' becomes 4, because CInt rounds halves to even. Text that is not numeric throws.
    ''' </summary>
    Friend Function GetInt(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Integer
        Dim mystring As Integer

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function
    Friend Function GetInt16(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Integer
        Dim mystring As Integer

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function
    ''' <summary>
    ''' GetDouble requires a double-typed column; a Decimal or Integer column throws here. The
    ''' by-name overload converts instead.
    ''' </summary>
    Friend Function GetDbl(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Double
        Dim mystring As Double

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj.GetDouble(Index)
        End If
        Return mystring
    End Function
    Friend Function GetDbl(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Double
        Dim mystring As Double

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function
    ''' <summary>
    ''' GetDecimal requires a decimal or currency column. DBNull gives 0.
    ''' </summary>
    Friend Function GetDec(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Decimal
        Dim mystring As Decimal

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj.GetDecimal(Index)
        End If
        Return mystring
    End Function

    Friend Function GetDec(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Decimal
        Dim mystring As Decimal

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function

    ''' <summary>
    ''' GetFloat requires a single-precision column. DBNull gives 0.
    ''' </summary>
    Friend Function GetSng(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Single
        Dim mystring As Single

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj.GetFloat(Index)
        End If
        Return mystring
    End Function

    Friend Function GetSng(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Single
        Dim mystring As Single

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function

    ''' <summary>
    ''' DBNull gives False, so a missing flag reads the same as an explicit False.
    ''' </summary>
    Friend Function GetBool(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Boolean
        Dim mybool As Boolean

        mybool = False

        If Not IsDBNull(DataOj(Index)) Then
            mybool = DataOj.GetBoolean(Index)
        End If
        Return mybool
    End Function

    Friend Function GetBool(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Boolean
        Dim mybool As Boolean

        mybool = False

        If Not IsDBNull(DataOj(FeldName)) Then
            mybool = DataOj(FeldName)
        End If
        Return mybool
    End Function
    ''' <summary>
    ''' DBNull returns MinDatum instead of a Date. ImplantSQL turns MinDatum back into SQL NULL for
    ''' {§} and {@}, so a null date survives a read-modify-write round trip.
    ''' </summary>
    Friend Function GetDate(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Date
        Dim mydate As Date

        mydate = MinDatum

        If Not IsDBNull(DataOj(Index)) Then
            mydate = DataOj.GetDateTime(Index)
        End If

        Return mydate
    End Function

    Friend Function GetDate(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Date
        Dim mydate As Date

        mydate = MinDatum

        If Not IsDBNull(DataOj(FeldName)) Then
            mydate = DataOj(FeldName)
        End If

        Return mydate
    End Function
#Region "angepasst für Datarow"

    ''' <summary>
    ''' The DataRow overloads mirror the reader ones but always convert the Object with CStr or
    ''' implicit conversion, never with typed getters. For example, GetInt on a Decimal column works
    ''' here, with half-to-even rounding. Null values give "", 0, False or MinDatum.
    ''' </summary>
    Friend Function GetString(ByVal Index As Integer, ByVal DataOj As DataRow) As String
        Dim mystring As String

        mystring = ""

        If Not IsDBNull(DataOj(Index)) Then
            mystring = CStr(DataOj(Index))
        End If
        If mystring Is Nothing Then mystring = ""

        Return mystring
    End Function
    Friend Function GetString(ByVal FeldName As String, ByVal DataOj As DataRow) As String
        Dim mystring As String

        mystring = ""

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName).ToString
        End If
        If mystring Is Nothing Then mystring = ""

        Return mystring
    End Function

    Friend Function GetInt(ByVal Index As Integer, ByVal DataOj As DataRow) As Integer
        Dim mystring As Integer

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj(Index)
        End If
        Return mystring
    End Function
    Friend Function GetInt(ByVal FeldName As String, ByVal DataOj As DataRow) As Integer
        Dim mystring As Integer

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function
    Friend Function GetDec(ByVal Index As Integer, ByVal DataOj As DataRow) As Decimal
        Dim mystring As Decimal

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj(Index)
        End If
        Return mystring
    End Function

    Friend Function GetDec(ByVal FeldName As String, ByVal DataOj As DataRow) As Decimal
        Dim mystring As Decimal

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function

    Friend Function GetSng(ByVal Index As Integer, ByVal DataOj As DataRow) As Single
        Dim mystring As Single

        mystring = 0

        If Not IsDBNull(DataOj(Index)) Then
            mystring = DataOj(Index)
        End If
        Return mystring
    End Function

    Friend Function GetSng(ByVal FeldName As String, ByVal DataOj As DataRow) As Single
        Dim mystring As Single

        mystring = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            mystring = DataOj(FeldName)
        End If
        Return mystring
    End Function

    Friend Function GetBool(ByVal Index As Integer, ByVal DataOj As DataRow) As Boolean
        Dim mybool As Boolean

        mybool = False

        If Not IsDBNull(DataOj(Index)) Then
            mybool = DataOj(Index)
        End If
        Return mybool
    End Function

    Friend Function GetBool(ByVal FeldName As String, ByVal DataOj As DataRow) As Boolean
        Dim mybool As Boolean

        mybool = False

        If Not IsDBNull(DataOj(FeldName)) Then
            mybool = DataOj(FeldName)
        End If
        Return mybool
    End Function
    ''' <summary>
    ''' Same MinDatum convention as the reader overloads, so callers can test against MinDatum for
    ''' both sources.
    ''' </summary>
    Friend Function GetDate(ByVal Index As Integer, ByVal DataOj As DataRow) As Date
        Dim mydate As Date

        mydate = MinDatum

        If Not IsDBNull(DataOj(Index)) Then
            mydate = DataOj(Index)
        End If

        Return mydate
    End Function

    Friend Function GetDate(ByVal FeldName As String, ByVal DataOj As DataRow) As Date
        Dim mydate As Date

        mydate = MinDatum

        If Not IsDBNull(DataOj(FeldName)) Then
            mydate = DataOj(FeldName)
        End If

        Return mydate
    End Function
#End Region
    ''' <summary>
    ''' Mit text string für SQL mit platzhaltern überladen
    ''' Einsetzen von Platzhaltern in Form einer Textevorgabe für SQL Befehle. 
    ''' Platzhalter: {} als Container für die Werte werden in Trennprogramm erstellt.
    ''' Text enthält platzhalter
    ''' </summary>
    ''' <param name="Text">Text mit Platzhaltern als string</param>
    ''' <param name="values">Werte zum einsetzen liste</param>
    ''' <returns>Text mit richtigen Werten </returns>
    ''' <remarks>platzhalter: {$} = string, {§} = datetime, {@} = date, {€} = decimal, {%} = single, {#} = integer, {!} = boolean</remarks>
    <DebuggerStepThrough()> Friend Function ImplantSQL(ByVal Text As String, ByVal ParamArray values() As Object) As String
        ' Scans the text for three-character placeholders of the form {x}, left to right. Each
        ' recognised placeholder consumes the next entry of values in order, so values must be
        ' passed in the order the placeholders appear. Fewer values than placeholders throws
        ' IndexOutOfRangeException, and extra values are ignored. Braces that are not followed by
        ' "}" two characters later stay unchanged, and so does a brace pair around an unknown
        ' character.
        Dim vPos As Integer
        Dim vNext As Integer
        Dim nextChar, Helper As String
        Dim sb As StringBuilder
        Dim complete As StringBuilder
        Dim skip, count As Integer
        Dim gefunden As Boolean
        Dim l As Integer

        ' Blank, whitespace-only or Nothing text returns "" at once, even if values were passed.
        If IsLeerStr(Text) = True Then
            Return ""
        End If

        ' The builder gets room for twice the template length, which saves regrowth for typical
        ' values.
        l = Text.Length() * 2

        sb = New StringBuilder(Text, l)
        vPos = 1
        vNext = 0
        nextChar = ""
        skip = 0
        ' count starts at -1 because it is increased before each lookup, so the first placeholder
        ' reads values(0).
        count = -1
        gefunden = False
        Helper = ""

        Do
            ' The builder changes after every replacement, so the string used for InStr is
            ' refreshed on every pass. vPos is a 1-based InStr position, while StringBuilder
            ' offsets are 0-based, hence vPos - 1 later.
            Helper = sb.ToString
            vNext = 0
            vPos = InStr(vPos, Helper, "{")

            complete = New StringBuilder()

            If vPos > 0 Then
                vNext = InStr(vPos + 1, Helper, "}")
                ' Only a closing brace exactly two positions after the opening one counts. "{$}"
                ' qualifies, but "{ab}" and a "{" without a matching "}" only move the scan one
                ' character on.
                If vNext > 0 And vNext = vPos + 2 Then
                    'den Platzhalter übernehmen und dann aus dem Text entfernen
                    count += 1
                    nextChar = Mid$(Helper, vPos + 1, vNext - vPos - 1)
                    skip = Len(nextChar) + 2
                    Select Case nextChar
                        Case "$" 'string
                            ' The string case doubles every single quote before wrapping the value
                            ' in quotes, so O'Neil is written as 'O''Neil'. A Nothing value
                            ' appends nothing and gives ''.
                            complete.Append(values(count))
                            complete.Replace("'", "''")
                            complete.Insert(0, "'")
                            complete.Append("'")
                            gefunden = True
                        Case "€", "%", "#" 'zahlen
                            ' Is compares references. CStr returns the same instance only when the
                            ' value already is a String, so this branch is taken for string
                            ' arguments and numbers take the Else branch.
                            If values(count) Is CStr(values(count)) Then
                                Dim ZahlText As String = CStr(values(count))

                                ' String numbers are first reduced to digits, dot, comma and
                                ' minus, then checked with IsNumeric in the current culture. Under
                                ' a comma-decimal culture, "1.234,50 EUR" becomes "1.234,50",
                                ' converts to 1234.5 for {€}, is appended as "1234,5" and ends as
                                ' 1234.5 after the comma replacement.
                                ZahlText = ClearNumericStringToFload(ZahlText)
                                If IsNumeric(ZahlText) = True Then

                                    If nextChar = "€" Then
                                        complete.Append(CDec(ZahlText))
                                    ElseIf nextChar = "%" Then
                                        complete.Append(CSng(ZahlText))
                                    ElseIf nextChar = "#" Then
                                        ' For {#} the cleaned text is reduced again to digits and
                                        ' minus before CInt, so "-1.500" becomes -1500.
                                        ZahlText = ClearNumericStringToInt(ZahlText)
                                        complete.Append(CInt(ZahlText))
                                    End If
                                    ' Append formats with the current culture, so a comma decimal
                                    ' separator would split the SQL value list. Replacing it with
                                    ' a dot gives the decimal point that SQL expects.
                                    complete.Replace(",", ".")
                                Else
                                    ' An input that cleans down to an empty string is written as
                                    ' 0. Any other non-numeric text is written as the word ERROR
                                    ' in place of the number.
                                    If ZahlText.Length = 0 Then
                                        complete.Append("0")
                                    Else
                                        complete.Append("ERROR")
                                    End If
                                End If
                            Else
                                If IsNumeric(values(count)) = True Then
                                    If nextChar = "€" Then
                                        complete.Append(CDec(values(count)))
                                    ElseIf nextChar = "%" Then
                                        complete.Append(CSng(values(count)))
                                    ElseIf nextChar = "#" Then
                                        ' Non-string numbers are converted directly. CInt rounds
                                        ' halves to even, so 2.5 gives 2. A Nothing or non-numeric
                                        ' object writes ERROR.
                                        complete.Append(CInt(values(count)))
                                    End If
                                    complete.Replace(",", ".")

                                Else
                                    complete.Append("ERROR")
                                End If
                            End If
                            gefunden = True
                        Case "§" 'datum
                            ' A value that is not a date, or that equals MinDatum, becomes the SQL
                            ' keyword NULL. Otherwise SQLDateTimeTest formats it with the time for
                            ' {§} and without it for {@}.
                            If IsDate(values(count)) Then
                                If CDate(values(count)) = MinDatum Then
                                    complete.Append("NULL")
                                Else
                                    complete.Append(SQLDateTimeTest(CDate(values(count)), False))
                                End If
                            Else
                                complete.Append("NULL")
                            End If
                            gefunden = True
                        Case "@" 'nur datum
                            If IsDate(values(count)) Then
                                If CDate(values(count)) = MinDatum Then
                                    complete.Append("NULL")
                                Else
                                    complete.Append(SQLDateTimeTest(CDate(values(count)), True))
                                End If
                            Else
                                complete.Append("NULL")
                            End If
                            gefunden = True
                        Case "!" ' boolean
                            ' CBool throws for text that is not a boolean. True is written as 1 on
                            ' SQL Server and as -1 for Access, where a true Yes/No field holds -1.
                            ' False is 0 on both.
                            If CBool(values(count)) Then
                                If mSQLServer Then
                                    complete.Append("1")
                                Else
                                    complete.Append("-1")
                                End If
                            Else
                                complete.Append("0")
                            End If
                            gefunden = True
                        Case Else
                            gefunden = False
                    End Select

                    If gefunden = True Then
                        ' The three placeholder characters are removed and the rendered value is
                        ' inserted in their place. skip is always 3 here because the check above
                        ' fixes the inner text to one character.
                        sb.Remove(vPos - 1, skip)
                        sb.Insert(vPos - 1, complete)
                    Else
                        'wieder decrementieren da gar keine Ersetzung stattgefunden hat
                        count -= 1
                    End If
                    ' The next search starts after the inserted text, so braces inside a
                    ' substituted value are never taken as placeholders.
                    vPos += (1 + complete.Length)
                Else
                    vPos += 1
                End If
            End If
        Loop While vPos > 0

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Mit text string für SQL mit platzhaltern überladen
    ''' Einsetzen von Platzhaltern in Form einer Textevorgabe für SQL Befehle. 
    ''' Platzhalter: {} als Container für die Werte werden in Trennprogramm erstellt.
    ''' Text enthält platzhalter
    ''' </summary>
    ''' <param name="Text">Text mit Platzhaltern als string</param>
    ''' <param name="values">Werte zum einsetzen liste</param>
    ''' <returns>Text mit richtigen Werten </returns>
    ''' <remarks>platzhalter: {$} = string, {§} = datetime, {@} = date, {€} = decimal, {%} = single, {#} = integer, {!} = boolean</remarks>
    <DebuggerStepThrough()> Friend Function ImplantSQLAccess(ByVal pSwitchBoolSqlAccess As Boolean, ByVal Text As String, ByVal ParamArray values() As Object) As String
        ' Same placeholder engine as ImplantSQL with the same ordering and failure rules. The only
        ' difference is {!}: when pSwitchBoolSqlAccess is True, a true value is written as -1 even
        ' when mSQLServer is set. SignaturBistDuDa uses this for the Signatur table read through
        ' ConSig.
        Dim vPos As Integer
        Dim vNext As Integer
        Dim nextChar, Helper As String
        Dim sb As StringBuilder
        Dim complete As StringBuilder
        Dim skip, count As Integer
        Dim gefunden As Boolean
        Dim l As Integer

        If IsLeerStr(Text) = True Then
            Return ""
        End If

        l = Text.Length() * 2

        sb = New StringBuilder(Text, l)
        vPos = 1
        vNext = 0
        nextChar = ""
        skip = 0
        count = -1
        gefunden = False
        Helper = ""

        Do
            Helper = sb.ToString
            vNext = 0
            vPos = InStr(vPos, Helper, "{")

            complete = New StringBuilder()

            If vPos > 0 Then
                vNext = InStr(vPos + 1, Helper, "}")
                If vNext > 0 And vNext = vPos + 2 Then
                    'den Platzhalter übernehmen und dann aus dem Text entfernen
                    count += 1
                    nextChar = Mid$(Helper, vPos + 1, vNext - vPos - 1)
                    skip = Len(nextChar) + 2
                    Select Case nextChar
                        Case "$" 'string
                            complete.Append(values(count))
                            complete.Replace("'", "''")
                            complete.Insert(0, "'")
                            complete.Append("'")
                            gefunden = True
                        Case "€", "%", "#" 'zahlen
                            ' Same reference test as in ImplantSQL: only arguments that already
                            ' are strings go through the cleaning path.
                            If values(count) Is CStr(values(count)) Then
                                Dim ZahlText As String = CStr(values(count))

                                ZahlText = ClearNumericStringToFload(ZahlText)
                                If IsNumeric(ZahlText) = True Then

                                    If nextChar = "€" Then
                                        complete.Append(CDec(ZahlText))
                                    ElseIf nextChar = "%" Then
                                        complete.Append(CSng(ZahlText))
                                    ElseIf nextChar = "#" Then
                                        ZahlText = ClearNumericStringToInt(ZahlText)
                                        complete.Append(CInt(ZahlText))
                                    End If
                                    complete.Replace(",", ".")
                                Else
                                    If ZahlText.Length = 0 Then
                                        complete.Append("0")
                                    Else
                                        complete.Append("ERROR")
                                    End If
                                End If
                            Else
                                If IsNumeric(values(count)) = True Then
                                    If nextChar = "€" Then
                                        complete.Append(CDec(values(count)))
                                    ElseIf nextChar = "%" Then
                                        complete.Append(CSng(values(count)))
                                    ElseIf nextChar = "#" Then
                                        complete.Append(CInt(values(count)))
                                    End If
                                    complete.Replace(",", ".")

                                Else
                                    complete.Append("ERROR")
                                End If
                            End If
                            gefunden = True
                        Case "§" 'datum
                            If IsDate(values(count)) Then
                                If CDate(values(count)) = MinDatum Then
                                    complete.Append("NULL")
                                Else
                                    complete.Append(SQLDateTimeTest(CDate(values(count)), False))
                                End If
                            Else
                                complete.Append("NULL")
                            End If
                            gefunden = True
                        Case "@" 'nur datum
                            If IsDate(values(count)) Then
                                If CDate(values(count)) = MinDatum Then
                                    complete.Append("NULL")
                                Else
                                    complete.Append(SQLDateTimeTest(CDate(values(count)), True))
                                End If
                            Else
                                complete.Append("NULL")
                            End If
                            gefunden = True
                        Case "!" ' boolean
                            If CBool(values(count)) Then
                                If mSQLServer Then
                                    ' With the switch set, a true value is -1 on SQL Server as
                                    ' well, matching a table that stores true as -1. Without the
                                    ' switch the result equals ImplantSQL.
                                    If pSwitchBoolSqlAccess Then
                                        complete.Append("-1")
                                    Else
                                        complete.Append("1")
                                    End If
                                Else
                                    complete.Append("-1")
                                End If
                            Else
                                complete.Append("0")
                            End If
                            gefunden = True
                        Case Else
                            gefunden = False
                    End Select

                    If gefunden = True Then
                        sb.Remove(vPos - 1, skip)
                        sb.Insert(vPos - 1, complete)
                    Else
                        'wieder decrementieren da gar keine Ersetzung stattgefunden hat
                        count -= 1
                    End If
                    vPos += (1 + complete.Length)
                Else
                    vPos += 1
                End If
            End If
        Loop While vPos > 0

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds a date literal for SQL text. For SQL Server it is quoted and ordered by
    ''' Con.SQLDateFormat, using Cnf.DateSeparator between the parts. For Access it is wrapped in #
    ''' and always in month/day/year order. Parts are not zero-padded: day 5, month 3, 14:07:09
    ''' gives '5.3.&lt;year&gt; 14:7:9' with "dmy" and ".". The Access form is #3/5/&lt;year&gt;
    ''' 14:7:9#.
    ''' </summary>
    Friend Function SQLDateTimeTest(ByVal Datum As Date, ByVal onlyDate As Boolean) As String
        Dim myStringbuilder As StringBuilder

        myStringbuilder = New StringBuilder

        ' A Date parameter is always a valid date, so this test always passes and the builder is
        ' never left empty by it.
        If IsDate(Datum) = True Then
            With myStringbuilder
                If mSQLServer = True Then
                    .Append("'")
                    ' A format code other than dmy, mdy or ymd writes no date part, leaving only
                    ' the quotes and, if requested, the time.
                    Select Case Con.SQLDateFormat
                        Case "dmy"
                            .Append(Datum.Day())
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Month())
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Year())
                        Case "mdy"
                            .Append(Datum.Month())
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Day())
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Year())
                        Case "ymd"
                            .Append(Datum.Year())
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Month())
                            .Append(Cnf.DateSeparator)
                            .Append(Datum.Day())
                    End Select
                    ' onlyDate drops the time part. ImplantSQL passes True for {@} and False for
                    ' {§}.
                    If onlyDate = False Then
                        .Append(" ")
                        .Append(Datum.Hour)
                        .Append(":")
                        .Append(Datum.Minute)
                        .Append(":")
                        .Append(Datum.Second)
                    End If
                    .Append("'")
                Else
                    .Append("#")
                    .Append(Datum.Month())
                    .Append("/")
                    .Append(Datum.Day)
                    .Append("/")
                    .Append(Datum.Year)
                    If onlyDate = False Then
                        .Append(" ")
                        .Append(Datum.Hour)
                        .Append(":")
                        .Append(Datum.Minute)
                        .Append(":")
                        .Append(Datum.Second)
                    End If
                    .Append("#")
                End If
            End With

        End If

        Return myStringbuilder.ToString
    End Function

    ''' <summary>
    ''' Keeps only digits, dot, comma and minus, then collapses repeated runs of each. For example,
    ''' "EUR -1..234,,5" gives "-1.234,5". Because the collapse loops run until no pair is left, a
    ''' run such as "---" also ends as one sign. Empty input returns "", while Nothing throws on
    ''' Length. The result is not checked for being numeric; ImplantSQL does that with IsNumeric.
    ''' </summary>
    Public Shared Function ClearNumericStringToFload(ByVal InSt As String) As String
        ' A Static local in a Shared function is created once and reused by all later calls, so
        ' the pattern is compiled only once.
        Static _nonNumericRegex As New System.Text.RegularExpressions.Regex("[^0-9.,-]")
        Dim erg As String
        erg = ""

        If InSt.Length > 0 Then
            erg = _nonNumericRegex.Replace(InSt, "")
            Do While erg.IndexOf("--") > -1
                erg = erg.Replace("--", "-")
            Loop
            Do While erg.IndexOf(",,") > -1
                erg = erg.Replace(",,", ",")
            Loop
            Do While erg.IndexOf("..") > -1
                erg = erg.Replace("..", ".")
            Loop
        End If

        Return erg
    End Function
    ''' <summary>
    ''' Säubert Text für Datenbankeintrage von nicht gewollten Werten
    ''' </summary>
    ''' <param name="InSt">Eingabetext</param>
    ''' <returns>Ausgabetext septiert</returns>
    ''' <remarks></remarks>
    Public Shared Function ClearNumericStringToInt(ByVal InSt As String) As String
        ' Keeps only digits and minus signs and collapses runs of minus signs. Decimal and
        ' grouping separators are simply dropped, so "1.500" gives "1500" and "12,7" gives "127".
        ' Empty input gives "".
        Static _nonNumericRegex As New System.Text.RegularExpressions.Regex("[^0-9-]")
        Dim erg As String
        erg = ""

        If InSt.Length > 0 Then
            erg = _nonNumericRegex.Replace(InSt, "")

            Do While erg.IndexOf("--") > -1
                erg = erg.Replace("--", "-")
            Loop
        End If

        Return erg
    End Function
    ''' <summary>
    ''' Keeps digits only, so any sign is lost: "-42 kg" gives "42". Empty input gives "".
    ''' </summary>
    Public Shared Function ClearNumericStringToAbs(ByVal InSt As String) As String
        Static _nonNumericRegex As New System.Text.RegularExpressions.Regex("[^0-9]")
        Dim erg As String
        erg = ""

        If InSt.Length > 0 Then
            erg = _nonNumericRegex.Replace(InSt, "")
        End If

        Return erg
    End Function
    ''' <summary>
    ''' The address must have a local part of word characters, dots or hyphens, then @. The domain
    ''' is either dot-separated labels or a bracketed IPv4 prefix. It must end with two to four
    ''' letters or one to three digits, so a five-letter top-level domain fails. Nothing throws from
    ''' Regex.IsMatch.
    ''' </summary>
    Friend Function IsValidEmail(ByVal EmailText As String) As Boolean
        Return Regex.IsMatch(EmailText, "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")
    End Function
    ''' <summary>
    ''' Appends one row to ArbeitsProtokoll and then seals it with a SHA-1 hash. The hash covers the
    ''' ID of the row just below it as well as the new row's own fields, so every row depends on its
    ''' predecessor. Nothing is written when WorkText or Cnf.CID is empty.
    ''' </summary>
    Friend Sub SchreibArbeitsProtokoll(ByVal WorkText As String, Optional ByVal GastID As Integer = 0, Optional ByVal ReservNr As String = "", Optional ByVal Konto As Integer = 0)
        Dim sql As String
        Dim datText As Date
        Dim nr As Integer
        Dim myNr As Integer
        Dim hashCode As String
        Dim hashText As String

        If WorkText = "" Or Cnf.CID = "" Then
            Exit Sub
        End If

        ' The row text is passed through TeststringLen with a limit of 255 before anything is
        ' stored.
        WorkText = Fl.TeststringLen(WorkText, 255)

        ' When only a guest is given, the reservation number is looked up in Guests and its first
        ' two characters are dropped before it is stored. A result shorter than two characters is
        ' kept as it is.
        If ReservNr = "" And GastID > 0 Then
            sql = "SELECT ReservNr FROM Guests WHERE GastID=" & GastID.ToString & ";"
            ReservNr = Con.ExecuteSCString(sql)
            If ReservNr.Length >= 2 Then ReservNr = ReservNr.Substring(2)
        End If

        ' The same timestamp is both stored and hashed. Hashing a fresh Now would make the stored
        ' row impossible to re-verify.
        datText = Now()
        sql = "INSERT INTO ArbeitsProtokoll (CID, Datum, User_ID, ReservNr, GastID, WorkText,Konto) VALUES({$},{§},{$},{$},{#},{$},{#});"

        sql = ImplantSQL(sql, Cnf.CID, datText, Cnf.Users_ID, ReservNr, GastID, WorkText, Konto)

        ' ExecuteQKey supplies the new row's ID. That ID is used both in the hash and as the key
        ' of the closing UPDATE.
        nr = Con.ExecuteQKey(sql)

        ' Finds the nearest lower ID, which is the previous protocol row, to chain the hash. For
        ' the very first row this query returns whatever ExecuteSCInt yields when no row matches.
        sql = "SELECT TOP 1 id FROM Arbeitsprotokoll WHERE id < {#} ORDER BY id DESC"

        sql = Fl.ImplantSQL(sql, nr)

        myNr = Con.ExecuteSCInt(sql)

        'jetzt hash sammeln
        'pb Präfix (pb)16	int -> myInt
        'nr Int: ID
        'TDAt DatumZeit: Zeitstempel
        '_WorkText: Text
        '_Konto: Konto
        hashText = "PB16" & myNr.ToString & nr.ToString & datText.ToString & Cnf.Users_ID & ReservNr & GastID.ToString & WorkText & Konto.ToString

        hashCode = SHA1StringHash(hashText)

        sql = Fl.ImplantSQL("UPDATE ARBEITSPROTOKOLL SET Hashcode={$} WHERE ID={#}", hashCode, nr)
        Con.ExecuteNQ(sql)

    End Sub
    ''' <summary>
    ''' Hashes the ASCII bytes of the text with SHA-1 and returns 40 uppercase hex characters. ASCII
    ''' turns every non-ASCII character into '?', so texts that differ only in characters such as ä
    ''' and ö hash alike. Hex gives one digit for bytes below 16, hence the zero padding.
    ''' </summary>
    Public Function SHA1StringHash(ByVal strString As String) As String
        Dim SHA1 As New SHA1CryptoServiceProvider
        Dim plainText() As Byte
        Dim hashText() As Byte

        Dim strPlainText As String = ""
        Dim strHashText As String = ""

        plainText = System.Text.Encoding.ASCII.GetBytes(strString)

        hashText = SHA1.ComputeHash(plainText)

        For i As Integer = 0 To hashText.Length - 1
            strHashText = Hex(hashText(i))
            If Len(strHashText) = 1 Then
                strHashText = "0" & strHashText
            End If
            strPlainText = strPlainText & strHashText
        Next
        'Return hash string
        Return strPlainText
    End Function
    ''' <summary>
    ''' Appends one line of short date, long time and text to ProblemLog.txt. The file name is
    ''' concatenated directly to gbl_AppPfad, so that path has to end with a separator. AppendText
    ''' creates the file if it does not exist.
    ''' </summary>
    Friend Sub SchreibProblemLog(ByVal LogText As String)
        Dim writer As StreamWriter

        writer = File.AppendText(gbl_AppPfad & "ProblemLog.txt")
        writer.WriteLine("{0} {1} {2}", Date.Now.ToShortDateString, Date.Now.ToLongTimeString, LogText)
        With writer
            .Flush()
            .Close()
        End With

    End Sub
    ''' <summary>
    ''' Serialises a font as Name;Size;Style, which CreateFontsyle reads back. The size always uses
    ''' a dot, and CStr on the FontStyle enum gives its number, so bold Arial at 9.75 becomes
    ''' Arial;9.75;1. Nothing returns "".
    ''' </summary>
    Friend Function MachFontstring(ByVal XFont As Font) As String
        Dim MyString As StringBuilder
        Dim myText As String

        If XFont IsNot Nothing Then
            MyString = New StringBuilder(128)

            MyString.Append(XFont.Name)
            MyString.Append(";")
            myText = XFont.Size.ToString
            myText = myText.Replace(",", ".")
            MyString.Append(myText)
            MyString.Append(";")
            MyString.Append(CStr(XFont.Style))

            Return MyString.ToString
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Rebuilds a Font from the Name;Size;Style text. The separators in the size are replaced with
    ''' Cnf.DecimalSeparator before the implicit conversion to Single, so the text converts under
    ''' the current culture. A missing size gives 8 and a missing style gives Regular.
    ''' </summary>
    Friend Function CreateFontsyle(ByVal Dummy As String) As Font
        Dim mystyle As FontStyle
        Dim mywork() As String
        Dim myint As Integer
        Dim fontsize As Single

        mywork = Split(Dummy, ";")

        If mywork.GetUpperBound(0) > 0 Then
            fontsize = mywork(1).Replace(".", Cnf.DecimalSeparator).Replace(",", Cnf.DecimalSeparator)
            ' A size above 100 is taken as hundredths, so "975" becomes 9.75. A genuine size above
            ' 100 points therefore cannot be stored.
            If fontsize > 100 Then
                fontsize = fontsize / 100
            End If
        Else
            fontsize = 8
        End If

        If mywork.GetUpperBound(0) > 1 Then
            myint = mywork(2)
            mystyle = FontStyle.Regular

            ' Each style bit is tested on its own against the stored number and added to Regular.
            ' Bits that do not belong to these four flags are dropped; for example, 3 gives Bold
            ' plus Italic.
            If myint And System.Drawing.FontStyle.Bold Then
                mystyle = mystyle Or FontStyle.Bold
            End If

            If myint And System.Drawing.FontStyle.Italic Then
                mystyle = mystyle Or FontStyle.Italic
            End If

            If myint And System.Drawing.FontStyle.Underline Then
                mystyle = mystyle Or FontStyle.Underline
            End If

            If myint And System.Drawing.FontStyle.Strikeout Then
                mystyle = mystyle Or FontStyle.Strikeout
            End If
        Else
            mystyle = FontStyle.Regular
        End If

        Return New Font(mywork(0), fontsize, mystyle, GraphicsUnit.Point, 0)
    End Function
    ''' <summary>
    ''' True for Nothing, for "" and for text made only of whitespace.
    ''' </summary>
    Friend Function IsLeerStr(ByVal TestString As String) As Boolean
        If Not IsNothing(TestString) Then
            If TestString.Trim.Length = 0 Then
                Return True
            End If
        Else
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Cuts the text to SLen characters and turns Nothing into "". A limit of zero or less disables
    ''' cutting.
    ''' </summary>
    Friend Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String
        If TString Is Nothing Then
            TString = ""
        End If
        If SLen > 0 And TString.Length > SLen Then
            TString = TString.Substring(0, SLen)
        End If
        Return TString
    End Function
    ''' <summary>
    ''' Setting this switches the literal style of later ImplantSQL and SQLDateTimeTest calls on
    ''' this instance; Con.SQLServer itself is not changed.
    ''' </summary>
    Public Property SQLServer() As Boolean
        Get
            Return mSQLServer
        End Get
        Set(ByVal Value As Boolean)
            mSQLServer = Value
        End Set
    End Property
    ''' <summary>
    ''' Checks in two phases that the program can write. First it creates and deletes Test.sta in
    ''' gbl_AppPfad, then it writes the running product version into VersionsKontrolle. Each phase
    ''' tries up to five times, with counter 0 to 4 and a one-second wait between tries. On the
    ''' fifth failure it shows a message, logs it to ProblemLog.txt and returns False. True is
    ''' returned only after both phases succeed.
    ''' </summary>
    Friend Function PruefeSchreibrechte() As Boolean
        Dim retVal As Boolean
        Dim fehler As Boolean
        Dim Titel, Text, Caption As String
        Dim counter As Integer

        retVal = False
        Titel = ""

        counter = 0
        fehler = False
        Do
            fehler = False
            Dim sw As StreamWriter = Nothing
            Try
                Dim DateiName As String
                DateiName = gbl_AppPfad & "Test.sta"
                ' An old test file is removed first so that a leftover read-only copy does not
                ' block the new write.
                If File.Exists(DateiName) Then File.Delete(DateiName)
                sw = New StreamWriter(DateiName)
                sw.Write(" ")
                sw.Close()
                If File.Exists(DateiName) Then File.Delete(DateiName)
            Catch exSchreib As Exception
                gbl_ErrorBehandelt = True
                If sw IsNot Nothing Then sw.Close()
                ' The message appears only when counter is already 4, that is on the fifth
                ' consecutive failure of this phase.
                If counter > 3 Then
                    Titel = "Zugriffsprobleme auf Laufwerk "
                    Text = ". Der Tagesabschluss kann nicht durchgeführt werden. Bitte wenden Sie sich an Ihren Systemadministrator! " + exSchreib.Message
                    Caption = "Fehlermeldung"
                    MessageBox.Show(Titel & gbl_AppPfad & Text, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SchreibProblemLog(Titel & gbl_AppPfad & Text)
                    Return retVal
                Else
                    fehler = True
                End If
            End Try
            If Not fehler Then Exit Do
            counter += 1
            waitSeconds(1)
        Loop

        'Jetzt auf Datenbank schreiben testen

        counter = 0
        Do
            fehler = False
            Try
                Dim sonsttext As String
                sonsttext = Con.ExecuteSCString("SELECT ProgrammVersion FROM VersionsKontrolle;")

                sonsttext = Windows.Forms.Application.ProductVersion.ToString

                ' Writing the version is the actual write test, and it also keeps the stored
                ' version current.
                Con.ExecuteNQ(Fl.ImplantSQL("UPDATE VersionsKontrolle SET ProgrammVersion={$};", sonsttext.ToString))
            Catch exDBWrite As Exception
                gbl_ErrorBehandelt = True
                If counter > 3 Then
                    Titel = "Zugriffsprobleme auf Datenbank. "
                    Text = "Der Tagesabschluss kann nicht durchgeführt werden. ResiGo kann nicht schreibend auf die Datenbank zugreifen weil die dazu notwendigen Rechte fehlen. " + exDBWrite.Message
                    Caption = "Fehlermeldung"
                    MessageBox.Show(Titel & Text, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SchreibProblemLog(Titel & Text)
                    Return retVal
                Else
                    fehler = True
                End If
            End Try
            If Not fehler Then Exit Do
            counter += 1
            waitSeconds(1)
        Loop

        counter = 0

        retVal = True

        Return retVal

    End Function
    ''' <summary>
    ''' Returns 0 when the backup succeeds, 1 when the target file already exists and OverRide is
    ''' False, and 2 on any error. The target folder falls back to Cnf.SicherungsPfad and then to a
    ''' Backup folder under gbl_AppPfad, and is created if it is missing. The default file name uses
    ''' unpadded date parts, so month 3 and day 5 give ResiGo_BackUp_&lt;year&gt;_3_5.mdb or .bak.
    ''' </summary>
    Friend Function BackUp(ByVal SicherungsPfad As String, ByVal FileName As String, ByVal OverRide As Boolean, Optional ByVal pShowWaitIcon As Boolean = True) As Integer
        Dim DirInfo As DirectoryInfo
        Dim SicherungsMit As String
        Dim Export As String
        Dim retVal As Integer

        If pShowWaitIcon = True Then Cursor.Current = Cursors.WaitCursor

        retVal = 0 'Alles OK

        If SicherungsPfad = "" Then
            SicherungsPfad = Cnf.SicherungsPfad

            If SicherungsPfad = "" Then
                SicherungsPfad = gbl_AppPfad & "Backup"
            End If
        End If

        ' A trailing backslash is added so that the folder and file name can be joined by plain
        ' concatenation.
        If Not SicherungsPfad.EndsWith("\") Then SicherungsPfad = SicherungsPfad & "\"

        If FileName = "" Then
            If Con.SQLServer = False Then
                FileName = "ResiGo_BackUp_" + Date.Now.Year.ToString + "_" + Date.Now.Month.ToString + "_" + Date.Now.Day.ToString + ".mdb"
            Else
                FileName = "ResiGo_BackUp_" + Date.Now.Year.ToString + "_" + Date.Now.Month.ToString + "_" + Date.Now.Day.ToString + ".bak"
            End If
        End If
        Try
            DirInfo = New DirectoryInfo(SicherungsPfad)
        Catch ex3 As Exception
            gbl_ErrorBehandelt = True
            Mel.Variablele_1 = SicherungsPfad
            Mel.Message(204) 'kein zugriff auf Sicherungsordner ~1~
            Cursor.Current = Cursors.Default
            Return 2
        End Try


        If Not DirInfo.Exists Then
            Try
                DirInfo.Create()
            Catch ex3 As Exception
                gbl_ErrorBehandelt = True
                Mel.Variablele_1 = SicherungsPfad
                Mel.Message(153) 'kein zugriff auf Sicherungsordner ~1~
                Cursor.Current = Cursors.Default
                Return 2
            End Try
        End If
        If Con.SQLServer = False Then
            Try
                SicherungsMit = gbl_AppPfad + "ResiGO.mdb"

                Export = SicherungsPfad & FileName
                ' For Access the database file is copied as a file. The connection is closed first
                ' so the file is not held open during the copy.
                Con.CloseConection()
                If OverRide = True Then
                    File.Delete(Export)
                    File.Copy(SicherungsMit, Export, True)
                    retVal = 0
                Else
                    If Not File.Exists(Export) Then
                        File.Copy(SicherungsMit, Export)
                        retVal = 0
                    Else
                        retVal = 1
                    End If
                End If
            Catch ex As Exception
                gbl_ErrorBehandelt = True
                retVal = 2
            End Try
            Try
                ' After the copy the two-second pause comes before a new ClsConection is assigned
                ' to Con. This replaces the closed connection even when the copy failed, and a
                ' failure to reopen is only reported.
                Fl.waitSeconds(2)
                Con = New ClsConection(False)
            Catch exConOpen As Exception
                gbl_ErrorBehandelt = True
                Mel.Variablele_1 = exConOpen.Message
                Mel.Message(201)
            End Try
        Else
            Export = SicherungsPfad & FileName
            ' On SQL Server the server itself writes the file through BACKUP DATABASE. The path is
            ' therefore resolved on the database server, while the File.Exists check here looks at
            ' the local file system.
            If OverRide = True Then File.Delete(Export)
            If Not File.Exists(Export) Then
                Try
                    Dim qsql As String
                    qsql = ImplantSQL("BACKUP DATABASE [ResiGo] TO DISK = {$}", Export)
                    Con.ExecuteNQ(qsql)
                    retVal = 0
                Catch ex As Exception
                    gbl_ErrorBehandelt = True
                    retVal = 2
                End Try
            Else
                retVal = 1
            End If
        End If
        If pShowWaitIcon = True Then Cursor.Current = Cursors.Default
        Return retVal
    End Function
    ''' <summary>
    ''' Copies Lanlavik.mdb the same way BackUp copies the Access database, with the same folder
    ''' defaults and return codes. Unlike BackUp it leaves the connection open. When Cnf.Lanlavik is
    ''' False it does nothing and returns 0.
    ''' </summary>
    Friend Function BackUpLanlavik(ByVal SicherungsPfad As String, ByVal FileName As String, ByVal OverRide As Boolean) As Integer
        Dim Export As String, SicherungsMit As String
        Dim retVal As Integer
        Dim DirInfo As DirectoryInfo

        Cursor.Current = Cursors.WaitCursor

        retVal = 0 'Alles OK
        If Cnf.Lanlavik = True Then
            If SicherungsPfad = "" Then
                SicherungsPfad = Cnf.SicherungsPfad
                If SicherungsPfad = "" Then
                    SicherungsPfad = gbl_AppPfad & "Backup"
                End If
            End If
            If Not SicherungsPfad.EndsWith("\") Then SicherungsPfad = SicherungsPfad & "\"

            If FileName = "" Then
                FileName = "Lanlavik_BackUp_" + Date.Now.Year.ToString + "_" + Date.Now.Month.ToString + "_" + Date.Now.Day.ToString + ".mdb"
            End If
            Try
                DirInfo = New DirectoryInfo(SicherungsPfad)
            Catch ex3 As Exception
                gbl_ErrorBehandelt = True
                Mel.Variablele_1 = SicherungsPfad
                Mel.Message(204) 'kein zugriff auf Sicherungsordner ~1~
                Cursor.Current = Cursors.Default
                Return 2
            End Try
            If Not DirInfo.Exists Then
                Try
                    DirInfo.Create()
                Catch ex3 As Exception
                    gbl_ErrorBehandelt = True
                    Mel.Variablele_1 = SicherungsPfad
                    Mel.Message(153) 'kein zugriff auf Sicherungsordner ~1~
                    Cursor.Current = Cursors.Default
                    Return 2
                End Try
            End If
            Try
                SicherungsMit = gbl_AppPfad + "Lanlavik.mdb"

                Export = SicherungsPfad & FileName
                If OverRide = True Then
                    File.Delete(Export)
                    File.Copy(SicherungsMit, Export, True)
                    retVal = 0
                Else
                    If Not File.Exists(Export) Then
                        File.Copy(SicherungsMit, Export)
                        retVal = 0
                    Else
                        retVal = 1
                    End If
                End If
            Catch ex As Exception
                gbl_ErrorBehandelt = True
                retVal = 2
            End Try
        End If
        Cursor.Current = Cursors.Default
        Return retVal
    End Function
    ''' <summary>
    ''' Rounds to dec decimals half away from zero. When Cnf.Rappenrundung is set it rounds to the
    ''' nearest 0.05 instead and ignores dec.
    ''' </summary>
    Friend Function CommercialRound(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        If Cnf.Rappenrundung Then
            Return Rappenrundung(value, dec)
        End If
        Return Runden(value, dec)
    End Function

    ''' <summary>
    ''' Scales by 10^dec, rounds the absolute value half up and restores the sign. For dec 2, 2.345
    ''' becomes 234.5, then 235, then 2.35, and -2.345 gives -2.35.
    ''' </summary>
    Private Function Runden(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        Dim tmp As Decimal
        Dim v As Decimal

        tmp = value * Convert.ToDecimal(Math.Pow(10, dec))
        v = Math.Floor(Math.Abs(tmp))
        If (Math.Abs(tmp) - v) >= 0.5 Then
            v += 1
        End If
        Return Math.Sign(tmp) * v / Convert.ToDecimal(Math.Pow(10, dec))

    End Function
    ''' <summary>
    ''' Multiplies by 20, rounds to a whole number and divides by 20. For example, 1.23 gives 24.6,
    ''' then 25, then 1.25, and 1.22 gives 24.4, then 24, then 1.20.
    ''' </summary>
    Private Function Rappenrundung(ByVal value As Decimal, ByVal dec As Integer) As Decimal
        'Rappen-Rundung immer auf fünf Rappen kaufmännisch runden!
        Rappenrundung = value * 20
        Rappenrundung = Runden(Rappenrundung, 0)
        Rappenrundung = Rappenrundung / 20
    End Function

    ''' <summary>
    ''' Builds a phonetic key from an uppercased name. The first letter is kept, each following
    ''' consonant is mapped to a digit, and ß counts as two 2s. Letters without a code are dropped
    ''' without leaving a gap, so equal codes on both sides of a vowel merge. "SCHMIDT" gives S,
    ''' then 2533, then S253, and "MEYER" gives M6. The key has no padding and is cut at 20
    ''' characters. A blank name returns "".
    ''' </summary>
    Friend Function Soundex(ByVal strName As String) As String
        Dim firstChar, currentChar As String
        Dim strI, strNameNeu As String

        If strName.Trim.Length = 0 Then
            Return ""
        End If

        strI = ""
        strNameNeu = ""

        strName = strName.ToUpper
        firstChar = strName.Substring(0, 1)
        strI = firstChar
        strNameNeu = firstChar

        'Austausch der Buchstaben
        For IX As Integer = 1 To strName.Length - 1
            currentChar = strName.Substring(IX, 1)
            Select Case currentChar
                Case "B", "F", "P", "V" : strI = strI & "1"
                Case "C", "G", "J", "K", "Q", "S", "X", "Z" : strI = strI & "2"
                Case "D", "T" : strI = strI & "3"
                Case "L" : strI = strI & "4"
                Case "M", "N" : strI = strI & "5"
                Case "R" : strI = strI & "6"
                Case "ß" : strI = strI & "22"
            End Select

        Next

        'Mehrfache Buchstaben entfernen
        For IX As Integer = 1 To strI.Length - 1
            If strI.Substring(IX - 1, 1) <> strI.Substring(IX, 1) Then
                strNameNeu = strNameNeu & strI.Substring(IX, 1)
            End If
        Next
        'Anzahl der Stellen auf 20 Zeichen begrenzen
        If strNameNeu.Length > 20 Then
            strNameNeu = strNameNeu.Substring(0, 20)
        End If
        Return strNameNeu
    End Function

    ''' <summary>
    ''' Clears the read-only attribute if it is set and leaves other attributes unchanged. A missing
    ''' file counts as success. False is returned only when changing the attribute throws.
    ''' </summary>
    Friend Function RemoveWriteProtection(ByVal sFile As String) As Boolean
        Dim finfo As System.IO.FileInfo
        Dim retVal As Boolean
        retVal = True
        If Not File.Exists(sFile) Then Return True
        finfo = New FileInfo(sFile)
        Try
            If (finfo.Attributes And System.IO.FileAttributes.ReadOnly) <> 0 Then
                ' Xor clears the bit here because the check above guarantees that it is set.
                finfo.Attributes = finfo.Attributes Xor FileAttributes.ReadOnly
            End If
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            retVal = False
        End Try
        finfo = Nothing
        RemoveWriteProtection = retVal
    End Function


    ''' <summary>
    ''' Decodes Base64 text into bytes and throws on text that is not valid Base64.
    ''' </summary>
    Friend Function StringToByteArray(ByRef str As String) As Byte()
        Return System.Convert.FromBase64String(str)
    End Function

    ''' <summary>
    ''' Encodes bytes as Base64 text. ByteArrayToString and StringToByteArray undo each other.
    ''' </summary>
    Friend Function ByteArrayToString(ByRef Barr As Byte()) As String
        Return System.Convert.ToBase64String(Barr)
    End Function
    ''' <summary>
    ''' Luhn Test mit integriertem Bereich von 19 bis 10 Zeichen
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns>true wenn richtig</returns>
    Public Function checkLuhn(ByVal data As String) As Boolean
        ' Validates a number that ends with its check digit. The weight 2 - (i + len) Mod 2 is 1
        ' for the rightmost digit and alternates 2, 1, 2 to the left, with doubled digits above 9
        ' reduced by 9. "79927398713" sums to 70 and passes. No length check is made here, and
        ' every character is treated as a digit through its code minus 48.
        Dim sum As Integer = 0
        Dim len As Integer = data.Length
        Dim i As Integer = 0

        Do While i < len
            Dim dummy = ((AscW(data(i)) - 48) * (2 - (i + len) Mod 2))
            dummy -= (If(dummy > 9, 9, 0))
            sum += dummy
            i += 1
        Loop
        Return sum Mod 10 = 0
    End Function

    ''' <summary>
    ''' Computes the check digit to append to a number that does not have one yet. The rightmost
    ''' digit given is doubled, because it will sit second from the right once the check digit is
    ''' added. Every character must be a digit, otherwise Convert.ToInt32 throws.
    ''' </summary>
    Function getLuhn(ByVal data As String) As Integer
        Dim Summe As Integer = 0
        Dim gerade As Boolean = False
        Dim Prüfziffer As Integer

        For i As Integer = data.Length - 1 To 0 Step -1
            If Not gerade Then
                Dim dummy = Convert.ToInt32(data(i).ToString()) * 2
                If dummy >= 10 Then dummy -= 9
                Summe += dummy
            Else
                Summe += Convert.ToInt32(data(i).ToString())
            End If
            gerade = Not gerade
        Next

        ' This yields 10 minus the sum modulo 10, and a result of 10 becomes 0 below. For
        ' "7992739871" the sum is 67, giving (6 + 1) * 10 - 67 = 3, and the full number
        ' 79927398713 passes checkLuhn.
        Prüfziffer = ((Summe \ 10) + 1) * 10 - Summe

        If Prüfziffer.ToString.EndsWith("0") Then Prüfziffer = 0

        Return Prüfziffer

    End Function
    ''' <summary>
    ''' Prüft ob der URL erreichbar ist
    ''' </summary>
    ''' <param name="URL">Die Adresse</param>
    ''' <returns>TRUE falls der Ping erfolgreich ist</returns>
    Friend Function CheckURL(ByVal URL As String) As Boolean
        ' Sends an ICMP ping to the host name or IP given, so a host that blocks ping reports
        ' False even if it is reachable otherwise. Exceptions, such as an empty name or a name
        ' that cannot be resolved, set the error flag and return False.
        Dim Erg As Boolean = False
        Try
            Erg = My.Computer.Network.Ping(URL)
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Erg = False
        End Try
        CheckURL = Erg
    End Function
    ''' <summary>
    ''' Reads the Identifier value of the first processor from the registry. Text containing x86
    ''' returns 32 and anything else returns 64, so an identifier starting with Intel64 or AMD64
    ''' gives 64. If the key is missing, OpenSubKey returns Nothing and the call throws.
    ''' </summary>
    Public Function GetArchitektur() As Integer
        Dim Key As RegistryKey, SubKey As String
        Dim Value() As String
        Dim retVal As Integer

        retVal = 0
        Key = Registry.LocalMachine
        SubKey = "HARDWARE\DESCRIPTION\System\CentralProcessor\0"
        Value = CStr(Key.OpenSubKey(SubKey).GetValue("Identifier", "")).Split(","c)
        If Value.Length >= 1 Then
            If Value(0).IndexOf("x86") > -1 Then
                retVal = 32
            Else
                retVal = 64
            End If
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Returns the program files folder as the current process sees it. A 32-bit process on 64-bit
    ''' Windows gets the x86 variant.
    ''' </summary>
    Public Function GetProgrammOrdner() As String
        Dim Ordner As String
        Ordner = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)

        Return Ordner
    End Function
#Region "Signatur/Fiskal"
    ''' <summary>
    ''' Reads AESKey from the Fiskal table; with several rows, ExecuteSCString decides which value
    ''' is returned.
    ''' </summary>
    Friend Function Signatur_GetAesKey() As String
        Dim AesKey As String
        Dim Sql As String

        AesKey = ""
        Sql = "SELECT AESKey FROM Fiskal"
        AesKey = Con.ExecuteSCString(Sql)

        Return AesKey
    End Function


    ''' <summary>
    ''' Turns Base64url text into standard Base64 by mapping - to + and _ to /, then pads with = to
    ''' a multiple of four. For example, "abc" becomes "abc=". The decode and re-encode round trip
    ''' makes invalid input throw, and the result is Base64 text, not the decoded bytes.
    ''' </summary>
    Friend Function b64_url_decode(ByVal data As String) As String
        data = data.Replace("-", "+")
        data = data.Replace("_", "/")
        While data.Length Mod 4 <> 0
            data = data & "="
        End While

        Return Convert.ToBase64String(Convert.FromBase64String(data))
    End Function
    ''' <summary>
    ''' Checks that the signing program answers. It inserts a marker row into Signatur through
    ''' ConSig and polls that row for a Signatur value with Erledigt set. There are 75 polls 0.2
    ''' seconds apart, about 15 seconds in all. A call with no arguments binds to this overload and
    ''' not to the optional-parameter one below.
    ''' </summary>
    Public Function SignaturBistDuDa() As Boolean
        Dim Erg As Boolean
        Dim i As Integer
        Dim Sql As String
        Dim myNr As Integer
        Dim mysignal As String

        Erg = False
        Cursor.Current = Cursors.WaitCursor

        Dim WF As New Waitform("Prüfe Verbindung zur Signatureinheit")
        WF.Show()
        Sql = Fl.ImplantSQL("INSERT INTO Signatur (Txt) VALUES ({$});", "**EXEPRUEFUNG**")
        myNr = ConSig.ExecuteQKey(Sql)
        Fl.waitSeconds(0.2)
        For i = 0 To 74
            ' ImplantSQLAccess with True writes the Erledigt test as -1 even on SQL Server,
            ' matching how that table stores true.
            Sql = Fl.ImplantSQLAccess(True, "SELECT Signatur FROM Signatur WHERE ID={#} AND Erledigt={!}", myNr, True)
            mysignal = ConSig.ExecuteSCString(Sql)

            If mysignal <> "" Then
                Erg = True
                WF.Close()
                WF.Dispose()
                Return Erg
            End If
            Fl.waitSeconds(0.2)
        Next
        Erg = False
        WF.Close()
        WF.Dispose()
        Return Erg
    End Function
    ''' <summary>
    ''' Chooses the check by the configured signature unit. With no AT or DE unit it returns True at
    ''' once. For AT it polls the Signatur table 75 times every 0.2 seconds, unless pOnlyDECheck
    ''' skips the check and counts as success. For DE it uses the TSESignatur table.
    ''' </summary>
    Public Function SignaturBistDuDa(Optional pOnlyDECheck As Boolean = False) As Boolean
        Dim Erg As Boolean
        Dim i As Integer
        Dim Sql As String
        Dim myNr As Integer
        Dim mysignal As String

        Erg = False
        Cursor.Current = Cursors.WaitCursor

        Dim SignUnit = Fl.TSE_GetSignaturUnitCompany()
        ' The comparisons read as (SignUnit = SignaturAT) = False, so this returns True whenever
        ' the unit is neither AT nor DE.
        If SignUnit = eSignaturUnit.SignaturAT = False And SignUnit = eSignaturUnit.SignaturDE = False Then Return True

        Dim WF As New Waitform("Prüfe Verbindung zur Signatureinheit")

        WF.Show()

        If SignUnit = eSignaturUnit.SignaturAT Then
            If Not pOnlyDECheck Then
                Sql = Fl.ImplantSQL("INSERT INTO Signatur (Txt) VALUES ({$});", "**EXEPRUEFUNG**")
                myNr = ConSig.ExecuteQKey(Sql)
                For i = 0 To 74
                    Sql = Fl.ImplantSQL("SELECT Signatur FROM Signatur WHERE ID={#} AND Erledigt={!}", myNr, True)
                    mysignal = ConSig.ExecuteSCStringADO(Sql)

                    If mysignal <> "" Then
                        Erg = True
                        WF.Close()
                        WF.Dispose()
                        Return Erg
                    End If
                    Fl.waitSeconds(0.2)
                Next
                Erg = False
                WF.Close()
                WF.Dispose()
                Return Erg
            Else
                Erg = True
                WF.Close()
                WF.Dispose()
            End If
        ElseIf SignUnit = eSignaturUnit.SignaturDE Then
            ' For DE the answer has to be exactly OK, in any letter case. "FAIL - " followed by a
            ' reason shows that reason to the user, and any other non-empty answer returns False
            ' without a message. It makes 70 polls 0.1 seconds apart, about 7 seconds in all.
            Sql = Fl.ImplantSQL("INSERT INTO TSESignatur (Signatur) VALUES ({$});", "**EXEPRUEFUNG**")
            myNr = ConSig.ExecuteQKey(Sql)
            Dim iZaehler = 0
            Do
                Sql = Fl.ImplantSQL("SELECT Signatur FROM TSESignatur WHERE ID={#} AND Erledigt={!}", myNr, True)
                mysignal = ConSig.ExecuteSCStringADO(Sql)

                If mysignal <> "" Then
                    If mysignal.ToUpper = "OK" Then
                        Erg = True
                        WF.Close()
                        WF.Dispose()
                        Return Erg
                    Else
                        Dim sFehler As String = "FAIL - "
                        If mysignal.StartsWith(sFehler) Then
                            Dim sGrund As String = ""
                            sGrund = mysignal.Remove(0, sFehler.Length)
                            If Not sGrund.Trim = "" Then
                                Mel.Message(sGrund)
                            End If
                        End If
                        Erg = False
                        WF.Close()
                        WF.Dispose()
                        Return Erg
                    End If
                End If
                Fl.waitSeconds(0.1)
                iZaehler = iZaehler + 1
                If iZaehler >= 70 Then Exit Do
            Loop
            WF.Close()
            WF.Dispose()
            Erg = False
            Return Erg
        ElseIf SignUnit = eSignaturUnit.None Then
            Erg = True
            'Keine Signatur aktiv
        End If
        Return Erg
    End Function

    ''' <summary>
    ''' Creates the start receipt that activates signing. It needs ResiGoSignatur.exe in
    ''' gbl_LokalerExeStartPfad and runs only while the Fiskal activation flag is still False. It
    ''' asks first unless pAnzeigeAbfrage is False. A dummy reservation, guest and zero-balance
    ''' account are created, and a receipt is produced through FrmSignaturbeleg. The result is
    ''' written to Fiskal or FiskalSTATUS and shown to the user.
    ''' </summary>
    Public Function Signature_StartBelegPrüfung(Optional pAnzeigeAbfrage As Boolean = True) As Boolean
        Dim Erg As Boolean = False
        Dim Texte(3) As String

        Texte(0) = Mu.TransText("Startbeleg wurde erstellt")
        Texte(1) = Mu.TransText("Der Startbeleg konnte nicht korrekt erstellt werden. Überprüfen Sie ob die Signatur richtig verwendet wird.")
        Texte(2) = Mu.TransText("Vorgang wurde abgebrochen. ResiGoSignatur.exe wurde nicht gefunden")

        ' Signatur_SignierungAktiviert(True) is True only if a cash box ID exists and
        ' SIGNATUREAKTIVIERT is set, so a missing cash box ID also counts as not yet started.
        Dim SignatureAktiv = Signatur_SignierungAktiviert(True)

        If SignatureArbeitsPlatzVorhanden() = False Then
            Mel.Message(Texte(2))
            Return Erg
        End If

        If SignatureAktiv = False Then
            'Startbeleg wurde noch nicht erstellt
            'Nachfragen ob erstellt werden soll
            Dim iAntwort As Integer = 0
            If pAnzeigeAbfrage Then
                iAntwort = Mel.Message("Es wurde noch kein Startbeleg erstellt. Soll dieser jetzt erstellt werden?", "Signierung", "INFORMATION", "Ja", "Nein")
            Else
                iAntwort = MessageReturn.YES
            End If

            If iAntwort = MessageReturn.YES Then
                ' The unit is checked before any dummy records are created, so an unreachable unit
                ' leaves no reservation, guest or account behind.
                Dim SignaturErreichbar As Boolean = Fl.SignaturBistDuDa()
                Dim MelText As String = Texte(1)
                If SignaturErreichbar Then
                    'Neuen Konto erstellen -> Signaturbuchung
                    'Für Nullbeleg immer neuen Guest und neue Reservierung
                    Dim myReserv As New ClsReservierung()
                    ' The receipt needs a real account, so a reservation, a guest linked to it and
                    ' an account linked to the guest are saved in that order. Each step uses the
                    ' number produced by the save before it.
                    myReserv.Kurzname = "**NULLBELEG**"
                    myReserv.SaveReservierung()
                    Dim myGast As New ClsGast()
                    myGast.ReservierungsNr = myReserv.ReservierungsNr
                    myGast.Name1 = "**STARTBELEG**"
                    myGast.SaveGast(False)
                    Dim myKonto As New ClsKonto()
                    myKonto.GastID = myGast.GastID
                    myKonto.Saldo = 0
                    myKonto.BillNr = ""
                    myKonto.SaveKonto(True)


                    Dim WF As New FrmSignaturbeleg(True, False)

                    WF.Name = "**STARTBELEG**"
                    ' An empty return from StarteRechnung ends the method with False before any
                    ' Fiskal update, message or protocol entry.
                    If WF.StarteRechnung(myKonto.KontoNr, True, "**STARTBELEG**") = "" Then
                        Return False
                    End If

                    If WF.SignatureAusfall = False Then
                        MelText = Texte(0)
                        Erg = True
                    Else
                        Erg = False
                    End If

                    If Erg Then
                        'Akutalisieren Fiskal Signatur Aktiviert

                        Dim DatumInitial As String = Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0"c)
                        Dim DatumNow As Date = Now
                        Dim sqlAktFiskal As String
                        sqlAktFiskal = Fl.ImplantSQL("UPDATE Fiskal SET signatureaktiviert={!}, LastAutoNullBeleg={$}, SIGNATUREDATE={§}", True, DatumInitial, DatumNow)
                        Con.ExecuteNQ(sqlAktFiskal)

                        'Prüfen ob LastBackupBeleg = "" dann erstellen
                        Dim SignLastNullb As String
                        sqlAktFiskal = "SELECT LastBackupBeleg FROM Fiskal"
                        SignLastNullb = Con.ExecuteSCString(sqlAktFiskal)
                        ' LastBackupBeleg is only set when it is empty, so an existing value is
                        ' kept.
                        If SignLastNullb = "" Then
                            sqlAktFiskal = "UPDATE Fiskal SET LastBackupBeleg={$}"
                            sqlAktFiskal = Fl.ImplantSQL(sqlAktFiskal, DatumInitial)
                            Con.ExecuteNQ(sqlAktFiskal)
                        End If

                    Else
                        'Signatur deaktivieren -> Signatur wurde nicht erfolgreich erstellt
                        Dim sqlAktFiskal As String
                        ' A failed receipt writes 0 to FiskalSTATUS.Status.
                        sqlAktFiskal = Fl.ImplantSQL("UPDATE FiskalSTATUS SET Status={!}", False)
                        Con.ExecuteNQ(sqlAktFiskal)
                    End If
                Else
                    Mel.Message("Der Beleg kann nicht erstellt werden. Die ResiGoSignatur.exe antwortet nicht.")
                End If
                ' MelText starts as the failure text and is replaced only on success, so this
                ' message, the work protocol entry and the signature message are written on every
                ' attempt that reaches this point.
                If MelText <> "" Then
                    Mel.Message(MelText)
                    SchreibArbeitsProtokoll(MelText, 0, "", 0) 'Arbeitsprotkoll
                    Dim mySignMel As New clsSignaturMessage
                    mySignMel.SchreibeEintrag(MelText, "", clsSignaturMessage.eSignaturMessage.Start, True)

                End If
            End If
        End If
        Return Erg
    End Function

    ''' <summary>
    ''' Creates a zero-value receipt through the same dummy reservation, guest and account chain as
    ''' the start receipt. It needs the executable and a signing that is already activated, and
    ''' checks that the unit answers first. Unlike the start receipt it changes nothing in Fiskal;
    ''' it only reports and logs the outcome.
    ''' </summary>
    Public Function Signature_NullBelegPrüfung(Optional pAnzeigeAbfrage As Boolean = True) As Boolean
        Dim Erg As Boolean = False
        Dim Texte(3) As String

        Texte(0) = Mu.TransText("Nullbeleg wurde erstellt")
        Texte(1) = Mu.TransText("Der Nullbeleg konnte nicht korrekt erstellt werden. Überprüfen Sie ob die Signatur richtig verwendet wird.")
        Texte(2) = Mu.TransText("Vorgang wurde abgebrochen. ResiGoSignatur.exe wurde nicht gefunden")

        Dim SignatureAktiv = Signatur_SignierungAktiviert(True)


        If SignatureArbeitsPlatzVorhanden() = False Then
            Mel.Message(Texte(2))
            Return Erg
        End If

        If SignatureAktiv Then
            Dim SignaturErreichbar As Boolean = Fl.SignaturBistDuDa()
            Dim MelText As String = Texte(1)
            If SignaturErreichbar Then
                'Neuen Konto erstellen -> Signaturbuchung
                'Für Nullbeleg immer neuen Guest und neue Reservierung
                Dim myReserv As New ClsReservierung()
                myReserv.Kurzname = "**NULLBELEG**"
                myReserv.SaveReservierung()
                Dim myGast As New ClsGast()
                myGast.ReservierungsNr = myReserv.ReservierungsNr
                myGast.Name1 = "**NULLBELEG**"
                myGast.SaveGast(False)
                Dim myKonto As New ClsKonto()
                myKonto.GastID = myGast.GastID
                myKonto.Saldo = 0
                myKonto.BillNr = ""
                myKonto.SaveKonto(True)
                Dim myBill As New ClsBill(myKonto.KontoNr)

                Dim WF As New FrmSignaturbeleg(True, False)
                WF.Name = "**NULLBELEG**"

                ' An empty result from StarteRechnung ends the method without a message or
                ' protocol entry.
                If WF.StarteRechnung(myKonto.KontoNr, True, "**NULLBELEG**") = "" Then
                    Return False
                End If
                If WF.SignatureAusfall = False Then
                    MelText = Texte(0)
                    Erg = True
                Else
                    Erg = False
                End If

            Else
                Mel.Message("Der Nullbeleg kann nicht erstellt werden. Die ResiGoSignatur.exe antwortet nicht.")
            End If
            If MelText <> "" Then
                Mel.Message(MelText)
                SchreibArbeitsProtokoll(MelText, 0, "", 0) 'Arbeitsprotkoll
            End If
        Else
            Mel.Message("Der Nullbeleg kann nicht erstellt werden. Die Startbeleg wurde noch nicht erzeugt.")
        End If
        Return Erg
    End Function

    ''' <summary>
    ''' Closes the signing period. After creating the end receipt it marks open bills as transferred
    ''' and exports the receipt chain to JSON. It then switches FiskalSTATUS and the Fiskal flags
    ''' off, stamps all unassigned rows with the current CounterDEB and increases the counter. These
    ''' steps run only when signing is activated, the executable exists and the unit answers.
    ''' </summary>
    Public Function Signature_EndBelegPrüfung(pAnzeigeAbfrage As Boolean, Zerstoeren As Boolean) As Boolean
        Dim Erg As Boolean = False
        Dim Texte(3) As String

        Texte(0) = Mu.TransText("Endbeleg wurde erstellt")
        Texte(1) = Mu.TransText("Der Endbeleg konnte nicht korrekt erstellt werden. Überprüfen Sie ob die Signatur richtig verwendet wird.")
        Texte(2) = Mu.TransText("Vorgang wurde abgebrochen. ResiGoSignatur.exe wurde nicht gefunden")

        Dim SignatureAktiv = Signatur_SignierungAktiviert(True)

        If SignatureArbeitsPlatzVorhanden() = False Then
            Mel.Message(Texte(2))
            Return Erg
        End If

        If SignatureAktiv = True Then

            If Fl.SignaturBistDuDa() Then
                'Neuen Konto erstellen -> Signaturbuchung
                'Für Endbeleg immer neuen Guest und neue Reservierung
                Dim myReserv As New ClsReservierung()
                myReserv.Kurzname = "**ENDBELEG**"
                myReserv.SaveReservierung()
                Dim myGast As New ClsGast()
                myGast.ReservierungsNr = myReserv.ReservierungsNr
                myGast.Name1 = "**ENDBELEG**"
                myGast.SaveGast(False)
                Dim myKonto As New ClsKonto()
                myKonto.GastID = myGast.GastID
                myKonto.Saldo = 0
                myKonto.BillNr = ""
                myKonto.SaveKonto(True)
                Dim myBill As New ClsBill(myKonto.KontoNr)

                Dim WF As New FrmSignaturbeleg(True, False)
                WF.Name = "**ENDBELEG**"

                Dim ArbeitsProtokollText As String = ""

                ' The reason is asked for and logged before the receipt is created, so it is
                ' recorded even if the receipt is then aborted.
                Dim Grund As New frmSignaturAbfrage
                Grund.Initialisierung(2)
                ArbeitsProtokollText = Grund.GrundText

                If ArbeitsProtokollText <> "" Then
                    'Arbeitsprotkoll
                    SchreibArbeitsProtokoll(ArbeitsProtokollText, 0, "", 0)
                    Dim mySignMel As New clsSignaturMessage
                    mySignMel.SchreibeEintrag(ArbeitsProtokollText, "", clsSignaturMessage.eSignaturMessage.Ende, True)
                End If

                ' If the receipt is cancelled, an abort entry is written to both logs and the
                ' method returns False before any Fiskal data is changed.
                If WF.StarteRechnung(myKonto.KontoNr, True, "**ENDBELEG**") = "" Then
                    Dim AbActText As String = "Abbruch vor Erstellung vom Endbeleg"
                    SchreibArbeitsProtokoll(AbActText, 0, "", 0)
                    Dim mySignMel As New clsSignaturMessage

                    mySignMel.SchreibeEintrag(AbActText, "", clsSignaturMessage.eSignaturMessage.Ende, True)

                    Return False
                End If
                Dim signatureOut = WF.SignatureAusfall

                'Voreinstellungen
                Dim PReadAktiv As Boolean = True
                Dim PReadAktiviert As Boolean = True
                Dim PReadDate As Date = Date.Now

                Dim MelEnd As String = ""

                ' Afterwards SIGNATUREAKTIV stays True while SIGNATUREAKTIVIERT becomes False, so
                ' a new start receipt is required before signing resumes.
                PReadAktiv = True
                PReadAktiviert = False
                MelEnd = "Endbeleg wurde erstellt"

                'Signatur aktualisieren
                Dim sql As String

                'Übergabewerte Fiskal
                sql = ""

                'Prüfen ob noch eine Buchung offen ist
                sql = Fl.ImplantSQL("SELECT COUNT(Billnr) FROM Bills WHERE Fiskalstatus<>{#} AND FiskalstatusUebertragen={#}", 0, 0)

                Dim iBelegeAnzahlSammelnoetig As Integer = Con.ExecuteSCInt(sql)

                'Alle offenen Bills auf geschlossen Stellen
                sql = Fl.ImplantSQL("UPDATE Bills SET FiskalstatusUebertragen={!} WHERE Fiskalstatus<>{#} AND FiskalstatusUebertragen={#}", True, 0, 0)
                Con.ExecuteNQ(sql)

                'Backup Ausserbetrieb.DEP

                Dim mydeb = Con.ExecuteSCInt("SELECT CounterDEB FROM Fiskal")
                ' The export has to run before the DEBCounter updates below. ExportATrust selects
                ' rows whose DEBCounter is still 0, and after the stamping those rows belong to
                ' the closed period.
                SignaturExport("SignatureExport_Ausserbetrieb_" + mydeb.ToString + "_")

                'STATUS auf Aus
                sql = "UPDATE FiskalSTATUS SET SammelBeleg={#},Status={#}"
                sql = Fl.ImplantSQL(sql, 0, 0)
                Con.ExecuteNQ(sql)

                'Akutalisieren Fiskal (Aktiviert, Aktiv, SignaturDate)
                sql = Fl.ImplantSQL("UPDATE Fiskal SET SIGNATUREAKTIV={!}, SIGNATUREAKTIVIERT={!}, SIGNATUREDATE={§}", PReadAktiv, PReadAktiviert, PReadDate)
                Con.ExecuteNQ(sql)

                'DebCounter akuallisieren (ist immer Aktuell)
                sql = Fl.ImplantSQL("UPDATE Bills SET DEBCounter={#} WHERE DEBCounter={#}", mydeb, 0)
                Con.ExecuteNQ(sql)
                sql = Fl.ImplantSQL("UPDATE Barsummenlist SET DEBCounter={#} WHERE DEBCounter={#}", mydeb, 0)
                Con.ExecuteNQ(sql)

                'COUNTERERHÖHEN
                mydeb += 1
                sql = Fl.ImplantSQL("UPDATE Fiskal Set CounterDEB={#}", mydeb)
                Con.ExecuteNQ(sql)
                Erg = True

                If MelEnd <> "" Then
                    'Arbeitsprotkoll
                    SchreibArbeitsProtokoll(MelEnd, 0, "", 0)
                    Dim mySignMel As New clsSignaturMessage
                    mySignMel.SchreibeEintrag(MelEnd, "", clsSignaturMessage.eSignaturMessage.Ende, True)

                End If
            End If
        Else
            Mel.Message("Der Nullbeleg kann nicht erstellt werden. Die Startbeleg wurde noch nicht erzeugt.")
        End If
        Return Erg
    End Function

    'Für AT
    Public Sub SignaturExport(ByVal pDateiAnfang As String)
        ' The file name is the given prefix plus year, month and day without padding and a .json
        ' extension. It is placed in Fiskal.Backuppath, and when that path is empty Path.Combine
        ' leaves a bare file name relative to the working directory.
        Dim FName As String = pDateiAnfang & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & ".json"
        Dim mypfad = GetSignaturBackupPath()
        Dim filename As String = System.IO.Path.Combine(mypfad, FName)
        ExportATrust(filename)
    End Sub

    ''' <summary>
    ''' Returns Fiskal.Backuppath as stored, which may be "".
    ''' </summary>
    Friend Function GetSignaturBackupPath() As String
        Dim retval As String
        Dim Sql As String
        Sql = "SELECT Backuppath FROM Fiskal"
        retval = Con.ExecuteSCString(Sql)
        Return retval
    End Function

    ''' <summary>
    ''' Writes the receipts that are not yet assigned to a period (DEBCounter 0) in ID order as a
    ''' UTF-8 JSON file. Each receipt is its Header, Payload and Signatur joined with dots into one
    ''' string. The structure is an object with a Belege-Gruppe array holding one group with the
    ''' cash box ID, an empty certificate, an empty list of certification authorities and the
    ''' receipt strings.
    ''' </summary>
    Private Function ExportATrust(ByVal pFilename As String) As Boolean
        Dim liste As New List(Of String)
        ' FileMode.Create truncates an existing file with the same name.
        Dim fs As New FileStream(pFilename, FileMode.Create, FileAccess.Write, FileShare.None)
        Dim sw As New StreamWriter(fs, System.Text.Encoding.UTF8)
        Dim lastDate As Date
        Dim sql As String
        sql = "SELECT Signaturedate FROM Fiskal"
        lastDate = Con.ExecuteSCDate(sql)

        Dim vonda As String = lastDate.ToShortDateString & " " & "00:00"
        Dim bisda As String = Cnf.Arbeitsdatum.ToShortDateString & " " & "23:59"

        sql = Fl.ImplantSQL("SELECT Header,Payload,Signatur FROM Barsummenlist WHERE DEBCounter={#} ORDER BY ID;", 0)
        Dim oReader As OleDbDataReader = Con.ReaderRead(sql)

        liste.Clear()
        Do While oReader.Read
            liste.Add(Fl.GetString(0, oReader) & "." & Fl.GetString(1, oReader) & "." & Fl.GetString(2, oReader))
        Loop
        Con.ReaderClos(oReader)

        Dim s As New StringWriter
        Dim myCashBoxid As String = ""
        myCashBoxid = Con.ExecuteSCString("SELECT CASHBOXID FROM Fiskal")
        ' Only the receipt array is closed explicitly. Disposing the JsonTextWriter writes the
        ' missing end tokens for the open group object, the outer array and the root object, so
        ' the text is complete before it is copied to the file.
        Using writer As JsonWriter = New JsonTextWriter(s)
            writer.Formatting = Formatting.Indented
            writer.WriteStartObject()
            writer.WritePropertyName("Belege-Gruppe")
            writer.WriteStartArray()
            writer.WriteStartObject()
            writer.WritePropertyName("Kassen-ID")
            writer.WriteValue(myCashBoxid)
            writer.WritePropertyName("Signaturzertifikat")
            writer.WriteValue("") 'Hier kommt das Zertifikat rein
            writer.WritePropertyName("Zertifizierungsstellen")
            writer.WriteStartArray()
            writer.WriteEndArray()

            writer.WritePropertyName("Belege-kompakt")
            writer.WriteStartArray()

            'In - Sicherung befinden sich bereits alle Daten im richtigen Format
            For Each myposten In liste
                writer.WriteValue(myposten)
            Next

            writer.WriteEndArray()
        End Using
        sw.Write(s.ToString())
        sw.ToString()

        sw.Close()

        Return True
    End Function

    ''' <summary>
    ''' Returns whether SIGNATUREAKTIV equals pAktiv. Without a cash box ID the flag is taken as
    ''' False, so a call with False returns True.
    ''' </summary>
    Friend Function Signatur_SignierungAktiv(ByVal pAktiv As Boolean) As Boolean
        Dim Erg As Boolean = False
        Dim SignModusAktiv As Boolean = False
        Dim So As String

        If Signatur_SignaturEinheitVorhanden() Then
            So = "SELECT SIGNATUREAKTIV FROM Fiskal"
            SignModusAktiv = Con.ExecuteSCBool(So)
        End If

        If SignModusAktiv = pAktiv Then
            Erg = True
        End If

        Return Erg
    End Function

    ''' <summary>
    ''' Returns whether SIGNATUREAKTIVIERT equals pAktiviert, with the same rule as above: no cash
    ''' box ID counts as False.
    ''' </summary>
    Friend Function Signatur_SignierungAktiviert(ByVal pAktiviert As Boolean) As Boolean
        Dim Erg As Boolean = False
        Dim SignModusAktiviert As Boolean = False
        Dim So As String

        If Signatur_SignaturEinheitVorhanden() Then
            So = "SELECT SIGNATUREAKTIVIERT FROM Fiskal"
            SignModusAktiviert = Con.ExecuteSCBool(So)
        End If

        If SignModusAktiviert = pAktiviert Then
            Erg = True
        End If

        Return Erg
    End Function

    ''' <summary>
    ''' A signature unit counts as present when Fiskal has a non-empty Cashboxid.
    ''' </summary>
    Friend Function Signatur_SignaturEinheitVorhanden() As Boolean
        Dim Erg As Boolean = False

        Dim su As String
        su = "SELECT Cashboxid FROM Fiskal"
        su = Con.ExecuteSCString(su)
        If su <> "" Then
            Erg = True
        End If
        Return Erg
    End Function
    ''' <summary>
    ''' gbl_LokalerExeStartPfad is joined to the file name by concatenation, so it needs a trailing
    ''' separator.
    ''' </summary>
    Public Function SignatureArbeitsPlatzVorhanden() As Boolean
        Dim retVal As Boolean = False
        If File.Exists(gbl_LokalerExeStartPfad & "ResiGoSignatur.exe") Then
            retVal = True
        End If
        Return retVal

    End Function
    ''' <summary>
    ''' Splits the QR text at underscores and rebuilds it from fields 1 to 13. Fields 10, 12 and 13
    ''' are converted from Base64 to Base32 and the others are copied unchanged. Field 0 is always
    ''' dropped. Fewer than 14 fields throws IndexOutOfRangeException, and non-Base64 text in the
    ''' converted fields throws FormatException. Empty input returns "".
    ''' </summary>
    Public Function GetOCRCode(ByVal pQRCode As String) As String
        Dim ocr As String = ""
        If pQRCode <> "" Then
            Dim Part() As String = pQRCode.Split("_"c)
            Dim Zertifikat As String = Part(10)
            Dim UmsatzZaehler As String = Part(12)
            Dim Hashwert As String = Part(13)

            Dim sig As Byte() = Convert.FromBase64String(Zertifikat)
            Dim uz2 As Byte() = Convert.FromBase64String(UmsatzZaehler)
            Dim hash2 As Byte() = Convert.FromBase64String(Hashwert)

            Dim b32sig As String = ToBase32String(sig)
            Dim b32Uz As String = ToBase32String(uz2)
            Dim b32Hash As String = ToBase32String(hash2)

            ocr = String.Format("{0}_{1}_{2}_{3}_{4}_{5}_{6}_{7}_{8}_{9}_{10}_{11}_{12}", Part(1).ToString, Part(2).ToString, Part(3).ToString, Part(4).ToString,
                                Part(5).ToString, Part(6).ToString, Part(7).ToString, Part(8).ToString, Part(9).ToString,
                                b32sig, Part(11).ToString, b32Uz, b32Hash)

        End If
        Return ocr
    End Function
    ''' <summary>Converts a byte array to Base32 encoded string</summary>
    ''' <param name="bytes">Array of bytes to be converted to Base32 string</param>
    ''' <returns>Base32 encoded string</returns>
    Friend Shared Function ToBase32String(ByVal bytes As Byte()) As String
        ' Encodes bytes as Base32 with the alphabet A to Z and 2 to 7, most significant bits
        ' first, padding with = to a multiple of eight characters. Nothing returns Nothing and an
        ' empty array returns "". The single byte 255 gives 11111 and then 111 followed by two
        ' zero bits, that is "74" plus six = signs.
        If bytes Is Nothing Then Return Nothing
        If bytes.Length = 0 Then Return String.Empty

        Dim inByteSize As Integer = 8
        Dim outByteSize As Integer = 5
        Dim base32Chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567"

        Dim result As New StringBuilder(CInt(bytes.Length * inByteSize / outByteSize))
        Dim i As Integer = 0, j As Integer = 0
        Dim outByte As Byte = 0
        Dim outBits As Integer = 0
        While i < bytes.Length
            ' Each step takes as many bits as are left in the current input byte or as many as the
            ' current output character still needs, whichever is fewer.
            Dim read As Integer = Math.Min(inByteSize - j, outByteSize - outBits)
            outByte = outByte << read
            ' Shifting right keeps the bits already consumed from this byte above the new ones.
            ' Those extra bits always land above bit 4, so the And 31 mask removes them before the
            ' character is chosen.
            outByte = outByte Or (bytes(i) >> (inByteSize - (j + read)))
            j += read
            If j >= inByteSize Then
                i += 1
                j = 0
            End If
            outBits += read
            If outBits >= outByteSize Then
                outByte = CByte(outByte And 31)
                result.Append(base32Chars(outByte))
                outBits = 0
            End If
        End While

        ' pad the last byte
        If outBits > 0 Then
            ' A final group of fewer than five bits is shifted left to fill the character with
            ' zero bits.
            outByte = outByte << (outByteSize - outBits)
            outByte = CByte(outByte And 31)
            result.Append(base32Chars(outByte))
        End If

        ' Padding brings the length to a multiple of eight, as the Base32 scheme requires.
        result.Append(String.Empty.PadRight(If(result.Length Mod 8 = 0, 0, 8 - result.Length Mod 8), "="c))

        Return result.ToString
    End Function
    ''' <summary>
    ''' Returns Fiskal.CashboxID; "" means that no AT signature unit has been set up.
    ''' </summary>
    Public Function GetCashboxID() As String
        Dim retVal As String = ""
        Dim Sql As String

        Sql = "SELECT CashboxID FROM Fiskal"
        retVal = Con.ExecuteSCString(Sql)

        Return retVal
    End Function

    ''' <summary>
    ''' Reads a picture file into a copy in memory, so the file is closed again at once, also when
    ''' it is no picture.
    ''' </summary>
    Friend Function BildAusDatei(ByVal Datei As String) As Image
        Using Leser As New StreamReader(Datei), Quelle As Image = Image.FromStream(Leser.BaseStream)
            Return New Bitmap(Quelle)
        End Using
    End Function

    ''' <summary>
    ''' Produces a QR code bitmap at scaling level 6, which QrSkalierungUmrechnen turns into a
    ''' module width of 2.
    ''' </summary>
    Friend Function QRCodeCreate(ByVal pQRCode As String) As Bitmap
        Return CType(QRCodeCreate(pQRCode, 6, BarCodeType.QRCode), Bitmap)

    End Function

    ''' <summary>
    ''' Configures the Spire barcode generator and returns the image it produces. ShowText is False,
    ''' so no caption is drawn even though ShowTextOnBottom is set. The module size X comes from the
    ''' level table below, and UseDpiX sets the resolution from the horizontal DPI.
    ''' </summary>
    Private Function QRCodeCreate(Text As String, Skalierung As Integer, Optional pCode As BarCodeType = BarCodeType.QRCode) As System.Drawing.Image
        Dim Settings = New BarcodeSettings()

        Settings.Data = Text 'set the value which u want to convert into qrcode image
        BarcodeSettings.ApplyKey("YOUR-SPIRE-BARCODE-LICENSE-KEY")
        Settings.Type = pCode
        Settings.ResolutionType = Spire.Barcode.ResolutionType.UseDpiX
        Settings.ShowTextOnBottom = True
        Settings.UseAntiAlias = False
        Settings.X = QrSkalierungUmrechnen(Skalierung)
        Settings.ShowText = False
        Dim barcodeGenerator = New BarCodeGenerator(Settings)

        Dim myBitmap As System.Drawing.Image
        myBitmap = barcodeGenerator.GenerateImage

        Return myBitmap


    End Function

    ''' <summary>
    ''' Maps levels 1 to 9 to module sizes from 0.3 to 3 in steps of roughly 0.3. Level 0 and any
    ''' value outside 0 to 9 give 1.3, the same as level 4.
    ''' </summary>
    Private Function QrSkalierungUmrechnen(ByVal Stufe As Integer) As Single
        Dim retVal As Single = 0
        Select Case Stufe
            Case 0
                retVal = 1.3
            Case 1
                retVal = 0.3
            Case 2
                retVal = 0.6
            Case 3
                retVal = 1
            Case 4
                retVal = 1.3
            Case 5
                retVal = 1.6
            Case 6
                retVal = 2
            Case 7
                retVal = 2.3
            Case 8
                retVal = 2.6
            Case 9
                retVal = 3
            Case Else
                retVal = 1.3
        End Select
        Return retVal
    End Function
    ''' <summary>
    ''' Totals the item prices of one bill per booking type, skipping type 0. Only types 3 and 4 are
    ''' added; types 2, 5 and 6 add nothing and any other type is ignored. For example, sums of 10
    ''' for type 3, 5 for type 4 and 20 for type 6 give 15.
    ''' </summary>
    Friend Function GetSonderBillItems(ByVal pBillnr As String, Optional pNullbelg As Boolean = False) As Decimal
        Dim Erg As Decimal = 0
        Dim So As String
        Dim oA As OleDbDataReader
        'Buchart "4", "6", "5", "3", "2"

        So = "SELECT Sum(GPreis),Buchart FROM BillItems WHERE BillNr={$} AND Buchart<>0 GROUP BY Buchart ORDER BY Buchart"
        So = Fl.ImplantSQL(So, pBillnr)
        oA = Con.ReaderRead(So)
        Do While oA.Read
            Dim Mysum As Decimal = Fl.GetDec(0, oA)
            Dim MyDat As Integer = Fl.GetInt(1, oA)

            Select Case MyDat
                Case 4
                    If pNullbelg Then
                        Erg += Mysum
                    Else
                        Erg += Mysum
                    End If
                Case 6
                    If pNullbelg Then
                        Erg += 0
                    Else
                        Erg += 0
                    End If
                Case 5
                    If pNullbelg Then
                        Erg += 0
                    Else
                        Erg += 0
                    End If
                Case 3
                    If pNullbelg Then
                        Erg += Mysum
                    Else
                        Erg += Mysum
                    End If
                Case 2
                    If pNullbelg Then
                        Erg += 0
                    Else
                        Erg += 0
                    End If
            End Select
        Loop
        Con.ReaderClos(oA)
        Return Erg
    End Function
    'Frage ob Signatur irgendwann verwendet wurde.
    Public Function SignatureVerwendet() As Boolean
        ' True if a cash box ID exists, if signing was ever activated, or if BarSummenList holds
        ' any rows. False only when all three are absent.
        Dim Erg As Boolean = False
        Dim So As String
        So = "SELECT Cashboxid FROM Fiskal"
        If Con.ExecuteSCString(So) = "" Then
            'Keine Kassen ID vorhanden
            So = "SELECT Signatureaktiviert FROM Fiskal"
            If Con.ExecuteSCBool(So) = False Then
                'Prüfen ob bereits eine Buchung vornhanden ist
                So = "Select Count(ID) FROM BarSummenList"
                If Con.ExecuteSCInt(So) > 0 Then Erg = True
            Else
                'Für diese Lizenz wurde bereits einmal eine Signatur aktiviert.
                Erg = True
            End If
        Else
            Erg = True
        End If
        Return Erg
    End Function

    ''' <summary>
    ''' Runs only with a cash box ID and an activated signing. The unit is contacted only when a
    ''' collective receipt is pending. clsatrust creates that receipt only when the unit answered
    ''' and no failure receipt is flagged.
    ''' </summary>
    Public Sub Signaturepruefung()
        Dim SignaturVorhanden As Boolean
        SignaturVorhanden = False

        If Fl.GetCashboxID() <> "" Then
            If Fl.Signatur_SignierungAktiviert(True) Then
                Dim myAd As New clsatrust
                Dim istAusfall As Boolean = myAd.IsAusfallBeleg()
                Dim istSammel As Boolean = myAd.IsSammelBeleg()

                If istSammel Then
                    SignaturVorhanden = Fl.SignaturBistDuDa()
                End If

                If SignaturVorhanden AndAlso (istSammel Or myAd.IsSammelBeleg()) AndAlso Not myAd.IsAusfallBeleg() Then
                    myAd.ErstelleSammelBeleg()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Any non-zero FiskalSTATUS.Status counts as a failure state.
    ''' </summary>
    Friend Function Signatur_AusfallAktiv() As Boolean
        Dim Erg As Boolean = False
        Dim Sql As String
        Dim AusWert As Integer
        Sql = "SELECT Status FROM FiskalSTATUS"
        AusWert = Con.ExecuteSCInt(Sql)

        If AusWert <> 0 Then
            Erg = True
        End If

        Return Erg
    End Function

    ''' <summary>
    ''' Writes the same kind of receipt JSON as ExportATrust, but without the cash box ID, to
    ''' SicherungsPfad concatenated with File, so the folder needs a trailing separator. The
    ''' selection is the same: rows still at DEBCounter 0 in ID order.
    ''' </summary>
    Public Sub DEPExport(ByVal VonDatum As Date, ByVal BisDatum As Date, ByVal SicherungsPfad As String, ByVal File As String)
        Dim liste As New List(Of String)
        Dim writer As StreamWriter = Nothing
        Dim fs As New FileStream(SicherungsPfad + File, FileMode.Create, FileAccess.Write, FileShare.None)

        writer = New StreamWriter(fs, System.Text.Encoding.UTF8)
        Cursor.Current = Cursors.WaitCursor

        Dim vonda As String = BisDatum.ToShortDateString & " " & "00:00"
        Dim bisda As String = BisDatum.ToShortDateString & " " & "23:59"

        Dim sql = Fl.ImplantSQL("SELECT Header,Payload,Signatur FROM Barsummenlist WHERE DEBCounter={#} ORDER BY ID;", 0)

        Dim oReader As OleDbDataReader = Con.ReaderRead(sql)

        liste.Clear()
        Do While oReader.Read
            liste.Add(Fl.GetString(0, oReader) & "." & Fl.GetString(1, oReader) & "." & Fl.GetString(2, oReader))
        Loop

        Con.ReaderClos(oReader)

        Dim s As New StringWriter()
        ' As in ExportATrust, disposing the JSON writer closes the open group object, outer array
        ' and root object.
        Using writer2 As JsonWriter = New JsonTextWriter(s)
            writer2.Formatting = Formatting.Indented
            writer2.WriteStartObject()
            writer2.WritePropertyName("Belege-Gruppe")
            writer2.WriteStartArray()
            writer2.WriteStartObject()
            writer2.WritePropertyName("Signaturzertifikat")
            writer2.WriteValue("")

            writer2.WritePropertyName("Zertifizierungsstellen")
            writer2.WriteStartArray()

            writer2.WriteEndArray()

            writer2.WritePropertyName("Belege-kompakt")
            writer2.WriteStartArray()

            'In - Sicherung befinden sich bereits alle Daten im richtigen Format
            For Each myposten In liste
                writer2.WriteValue(myposten)
            Next

            writer2.WriteEndArray()
        End Using

        writer.Write(s.ToString())
        writer.ToString()
        writer.Close()
        fs.Close()
    End Sub
#End Region

#Region "Rechnungsbuchexport/Postenexport/Protokollexport"
    ''' <summary>
    ''' Writes a semicolon-separated UTF-8 file with one row per bill. Both the header and the data
    ''' rows walk VAT slots and payment slots 0 to 5 under the same mMwst and mZahl flags in the
    ''' same order, so the optional column groups line up. A VAT slot adds four columns and a
    ''' payment slot adds two. The last column is the bill's Hashcode.
    ''' </summary>
    Public Sub RechnungsExport(ByVal VonDatum As Date, ByVal BisDatum As Date, ByVal Dateiname As String)
        Dim ExpListe As clsRechnungsbuchListe
        Dim writer As StreamWriter = Nothing
        Dim fs As FileStream
        Dim zeile As System.Text.StringBuilder
        Dim delimiter As String

        Cursor.Current = Cursors.WaitCursor

        ExpListe = New clsRechnungsbuchListe(VonDatum, BisDatum)

        fs = New FileStream(Dateiname, FileMode.Create, FileAccess.Write, FileShare.None)
        writer = New StreamWriter(fs, System.Text.Encoding.UTF8)

        'SCHREIBE TABELLENKOPF
        delimiter = ";"
        zeile = New System.Text.StringBuilder
        AddZeile(zeile, Mu.TransText("Rechnungs Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Datum"), delimiter)
        AddZeile(zeile, Mu.TransText("Mitarbeiter"), delimiter)
        AddZeile(zeile, Mu.TransText("Brutto"), delimiter)
        AddZeile(zeile, Mu.TransText("Netto"), delimiter)
        AddZeile(zeile, Mu.TransText("Zahlbetrag"), delimiter)
        AddZeile(zeile, Mu.TransText("Vorauszahlung"), delimiter)
        AddZeile(zeile, Mu.TransText("Tip"), delimiter)
        AddZeile(zeile, Mu.TransText("Auslage"), delimiter)
        AddZeile(zeile, Mu.TransText("Gutschrift"), delimiter)
        AddZeile(zeile, Mu.TransText("Gutschein"), delimiter)
        AddZeile(zeile, Mu.TransText("Kunde"), delimiter)
        AddZeile(zeile, Mu.TransText("Storno Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Rabattbetrag"), delimiter)
        For nr As Integer = 0 To 5
            If ExpListe.mMwst(nr) = True Then
                AddZeile(zeile, Mu.TransText("MwSt") + " " + nr.ToString, delimiter)
                AddZeile(zeile, Mu.TransText("MwSt Brutto") + " " + nr.ToString, delimiter)
                AddZeile(zeile, Mu.TransText("MwSt Netto") + " " + nr.ToString, delimiter)
                AddZeile(zeile, Mu.TransText("MwSt%") + " " + nr.ToString, delimiter)
            End If
            If ExpListe.mZahl(nr) = True Then
                AddZeile(zeile, Mu.TransText("Zahlart") + " " + nr.ToString, delimiter)
                AddZeile(zeile, Mu.TransText("Betrag") + " " + nr.ToString, delimiter)
            End If
        Next

        AddZeile(zeile, Mu.TransText("Prüfsumme"), delimiter)

        SchreibZeileInDatei(zeile, writer)

        'SCHREIBE DATEN IN TABELLE
        For Each mybk As ClsBillExport In ExpListe
            zeile = New System.Text.StringBuilder
            AddZeile(zeile, mybk.BillNr, delimiter)

            Dim ERDatum As Date
            ERDatum = mybk.Billdate

            AddZeile(zeile, ERDatum.ToShortDateString, delimiter)
            AddZeile(zeile, mybk.UsersID, delimiter)
            ' The "F" format uses the current culture with two decimals, so 12.5 is written as
            ' 12,50 under a comma culture. The semicolon delimiter keeps that comma from splitting
            ' the field.
            AddZeile(zeile, Format(mybk.Brutto, "F"), delimiter)
            AddZeile(zeile, Format(mybk.Netto, "F"), delimiter)
            AddZeile(zeile, Format(mybk.Zahlbetrag, "F"), delimiter)
            AddZeile(zeile, Format(mybk.aConto, "F"), delimiter)
            AddZeile(zeile, Format(mybk.Tip, "F"), delimiter)
            AddZeile(zeile, Format(mybk.Auslage, "F"), delimiter)
            AddZeile(zeile, Format(mybk.Gutschrift, "F"), delimiter)
            AddZeile(zeile, Format(mybk.Gutschein, "F"), delimiter)
            AddZeile(zeile, mybk.Gast, delimiter)
            AddZeile(zeile, mybk.GutschriftBillNr, delimiter)
            AddZeile(zeile, Format(mybk.RabattBetrag, "F"), delimiter)
            For nr As Integer = 0 To 5
                If ExpListe.mMwst(nr) = True Then
                    Select Case nr
                        Case 0
                            AddZeile(zeile, Format(mybk.MwStBetrag0, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStBrutto0, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStNetto0, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStprozent0, "F"), delimiter)
                        Case 1
                            AddZeile(zeile, Format(mybk.MwStBetrag1, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStBrutto1, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStNetto1, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStprozent1, "F"), delimiter)
                        Case 2
                            AddZeile(zeile, Format(mybk.MwStBetrag2, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStBrutto2, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStNetto2, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStprozent2, "F"), delimiter)
                        Case 3
                            AddZeile(zeile, Format(mybk.MwStBetrag3, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStBrutto3, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStNetto3, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStprozent3, "F"), delimiter)
                        Case 4
                            AddZeile(zeile, Format(mybk.MwStBetrag4, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStBrutto4, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStNetto4, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStprozent4, "F"), delimiter)
                        Case 5
                            AddZeile(zeile, Format(mybk.MwStBetrag5, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStBrutto5, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStNetto5, "F"), delimiter)
                            AddZeile(zeile, Format(mybk.MwStprozent5, "F"), delimiter)
                    End Select

                End If
                If ExpListe.mZahl(nr) = True Then
                    Select Case nr
                        Case 0
                            AddZeile(zeile, mybk.Zahlart0, delimiter)
                            AddZeile(zeile, Format(mybk.ZahlartBetrag0, "F"), delimiter)
                        Case 1
                            AddZeile(zeile, mybk.Zahlart1, delimiter)
                            AddZeile(zeile, Format(mybk.ZahlartBetrag1, "F"), delimiter)
                        Case 2
                            AddZeile(zeile, mybk.Zahlart2, delimiter)
                            AddZeile(zeile, Format(mybk.ZahlartBetrag2, "F"), delimiter)
                        Case 3
                            AddZeile(zeile, mybk.Zahlart3, delimiter)
                            AddZeile(zeile, Format(mybk.ZahlartBetrag3, "F"), delimiter)
                        Case 4
                            AddZeile(zeile, mybk.Zahlart4, delimiter)
                            AddZeile(zeile, Format(mybk.ZahlartBetrag4, "F"), delimiter)
                        Case 5
                            AddZeile(zeile, mybk.Zahlart5, delimiter)
                            AddZeile(zeile, Format(mybk.ZahlartBetrag5, "F"), delimiter)
                    End Select
                End If

            Next
            AddZeile(zeile, mybk.Hashcode, delimiter)

            SchreibZeileInDatei(zeile, writer)
        Next

        writer.Close()
        fs.Close()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Removes every delimiter from the field before appending it with a trailing delimiter, so a
    ''' text containing ";" cannot shift the following columns.
    ''' </summary>
    Private Sub AddZeile(ByRef iZeile As System.Text.StringBuilder, ByVal Text As String, ByVal Delimiter As String)
        Dim tmp As String = ""

        Text = Replace(Text, Delimiter, "", 1, -1, CompareMethod.Binary)

        tmp = Text & Delimiter

        iZeile.Append(tmp)
    End Sub

    ''' <summary>
    ''' Drops the last character, which is the trailing delimiter added by AddZeile, and ends the
    ''' row with CRLF.
    ''' </summary>
    Private Sub SchreibZeileInDatei(ByRef iZeile As System.Text.StringBuilder, ByRef swriter As StreamWriter)
        Dim zeile As String

        zeile = iZeile.ToString
        zeile = zeile.Substring(0, zeile.Length - 1)

        swriter.Write(zeile + vbCrLf)
    End Sub


    ''' <summary>
    ''' Exports one semicolon-separated row per booked item in the date range, built with the same
    ''' AddZeile and SchreibZeileInDatei helpers as RechnungsExport. The file is UTF-8 and is
    ''' overwritten if it exists.
    ''' </summary>
    Public Sub PostenExport(ByVal VonDatum As Date, ByVal BisDatum As Date, ByVal Dateiname As String)
        Dim writer As StreamWriter = Nothing
        Dim fs As New FileStream(Dateiname, FileMode.Create, FileAccess.Write, FileShare.None)
        Dim zeile As System.Text.StringBuilder
        Dim expList As clsPostenExport
        Dim delimiter As String

        writer = New StreamWriter(fs, System.Text.Encoding.UTF8)
        Cursor.Current = Cursors.WaitCursor

        'SCHREIBE TABELLENKOPF
        delimiter = ";"
        expList = New clsPostenExport(VonDatum, BisDatum)
        zeile = New System.Text.StringBuilder
        AddZeile(zeile, Mu.TransText("Rechnungs Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Datum"), delimiter)
        AddZeile(zeile, Mu.TransText("Artikel Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Bezeichnung"), delimiter)
        AddZeile(zeile, Mu.TransText("Anzahl"), delimiter)
        AddZeile(zeile, Mu.TransText("Einzelpreis"), delimiter)
        AddZeile(zeile, Mu.TransText("Gesamtpreis"), delimiter)
        AddZeile(zeile, Mu.TransText("MwSt%"), delimiter)
        AddZeile(zeile, Mu.TransText("Buchart"), delimiter)
        AddZeile(zeile, Mu.TransText("Warengruppe"), delimiter)
        AddZeile(zeile, Mu.TransText("Hauptgruppenart"), delimiter)
        AddZeile(zeile, Mu.TransText("Beleg-Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Belegdatum"), delimiter)
        AddZeile(zeile, Mu.TransText("Zahlart à konto"), delimiter)
        AddZeile(zeile, Mu.TransText("Rabattprozent"), delimiter)
        AddZeile(zeile, Mu.TransText("Rabattbetrag"), delimiter)
        AddZeile(zeile, Mu.TransText("Basispreis"), delimiter)

        SchreibZeileInDatei(zeile, writer)

        'SCHREIBE DATEN IN TABELLE
        For Each myposten As cPosten In expList

            zeile = New System.Text.StringBuilder
            AddZeile(zeile, myposten.BillNrInt.ToString, delimiter)
            AddZeile(zeile, myposten.BuchDatum.ToShortDateString, delimiter)
            AddZeile(zeile, myposten.Artikel_ID, delimiter)
            AddZeile(zeile, myposten.Bezeichnung, delimiter)
            AddZeile(zeile, Format(myposten.Anzahl, "F"), delimiter)
            AddZeile(zeile, Format(myposten.EPreis, "F"), delimiter)
            AddZeile(zeile, Format(myposten.GPreis, "F"), delimiter)
            AddZeile(zeile, Format(myposten.MwStProzent, "F"), delimiter)
            AddZeile(zeile, myposten.BuchartText, delimiter)
            AddZeile(zeile, myposten.Hauptgruppen_ID, delimiter)
            AddZeile(zeile, myposten.HauptgruppenArtText, delimiter)
            AddZeile(zeile, myposten.BelegNr, delimiter)
            AddZeile(zeile, myposten.BelegDatum.ToString, delimiter)
            AddZeile(zeile, myposten.ZahlartAconto, delimiter)
            AddZeile(zeile, Format(myposten.RabattProzent, "F"), delimiter)
            AddZeile(zeile, Format(myposten.RabattBetrag, "F"), delimiter)
            AddZeile(zeile, Format(myposten.BasisPreis, "F"), delimiter)

            SchreibZeileInDatei(zeile, writer)
        Next

        writer.Close()
        fs.Close()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Exports the work protocol rows of the date range, one per line, with the same helpers and
    ''' UTF-8 encoding. Datum and BelegDatum are written with ToString, so their form follows the
    ''' current culture.
    ''' </summary>
    Public Sub ProtokollExport(ByVal VonDatum As Date, ByVal BisDatum As Date, ByVal Dateiname As String)
        Dim writer As StreamWriter = Nothing
        Dim fs As New FileStream(Dateiname, FileMode.Create, FileAccess.Write, FileShare.None)
        Dim zeile As System.Text.StringBuilder
        Dim delimiter As String
        Dim ExpList As clsProtokollExport

        writer = New StreamWriter(fs, System.Text.Encoding.UTF8)

        delimiter = ";"
        Cursor.Current = Cursors.WaitCursor

        ExpList = New clsProtokollExport(VonDatum, BisDatum)

        zeile = New System.Text.StringBuilder
        AddZeile(zeile, Mu.TransText("Lfd. Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Datum"), delimiter)
        AddZeile(zeile, Mu.TransText("Mitarbeiter"), delimiter)
        AddZeile(zeile, Mu.TransText("Reservierungs Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Gast Nr."), delimiter)
        AddZeile(zeile, Mu.TransText("Text"), delimiter)
        AddZeile(zeile, Mu.TransText("Konto"), delimiter)

        SchreibZeileInDatei(zeile, writer)

        For Each myposten As cProtokoll In ExpList

            zeile = New System.Text.StringBuilder
            AddZeile(zeile, myposten.ID.ToString, delimiter)
            AddZeile(zeile, myposten.Datum.ToString, delimiter)
            AddZeile(zeile, myposten.User_ID, delimiter)
            AddZeile(zeile, myposten.ReservNr, delimiter)
            AddZeile(zeile, myposten.GastID.ToString, delimiter)  'Integer
            AddZeile(zeile, myposten.WorkText, delimiter)
            AddZeile(zeile, myposten.Konto.ToString, delimiter)

            SchreibZeileInDatei(zeile, writer)
        Next

        writer.Close()
        fs.Close()

        Cursor.Current = Cursors.Default
    End Sub
#End Region

    ''' <summary>
    ''' Derives a code from CRC32OfString over the current year, month, day and hour, concatenated
    ''' without padding, so it changes every hour. Text longer than ten characters keeps only its
    ''' part from index 10 on, and the result is padded on the right with zeros to at least ten
    ''' characters; for example, "123456" becomes "1234560000".
    ''' </summary>
    Public Function GetTempPasswort() As String
        Dim PW As Integer
        Dim Helperstring As String
        PW = PBUtilitys.CRC32.CRC32OfString(Date.Now.Year.ToString + Date.Now.Month.ToString + Date.Now.Day.ToString + Date.Now.Hour.ToString, True)
        Helperstring = PW.ToString()
        If Helperstring.Length > 10 Then
            Helperstring = Helperstring.Substring(10)
        End If
        Return Helperstring.PadRight(10, "0"c)
    End Function

    ''' <summary>
    ''' Reads Fiskal.AutoBeleg as an eSignaturFehler value. If the read throws, the error flag is
    ''' set and None is returned.
    ''' </summary>
    Friend Function AutomBelegErstellung() As eSignaturFehler
        Dim retVal As eSignaturFehler
        Dim Sql As String

        retVal = eSignaturFehler.None
        Sql = "SELECT AutoBeleg FROM Fiskal"
        Try
            retVal = Con.ExecuteSCInt(Sql)
        Catch ex As Exception
            gbl_ErrorBehandelt = True
        End Try
        Return retVal
    End Function

    Friend Function IstSignaturEintragVorhanden(ByVal pSignaturText As eSignaturFehlerText) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every Companys row gets the same unit.
    ''' </summary>
    Public Sub TSE_SetSignaturUnitCompany(ByVal pSUnit As eSignaturUnit)
        Dim sql = Fl.ImplantSQL("UPDATE Companys SET SignaturUnit={#}", pSUnit)
        Con.ExecuteNQ(sql)
    End Sub
    ''' <summary>
    ''' Reads the unit from Companys. When it is None, the unit is inferred from older data in this
    ''' order: any TSE public key in KontenSignatur or any TSE serial number in Bills means DE, and
    ''' any BarsummenList row or a non-empty Fiskal Cashboxid means AT. The inferred value is only
    ''' returned and never written back.
    ''' </summary>
    Public Function TSE_GetSignaturUnitCompany() As eSignaturUnit
        Dim myUnit As eSignaturUnit = eSignaturUnit.None
        ' With no values passed, ImplantSQL returns the text unchanged because it contains no
        ' placeholders.
        Dim Sql = Fl.ImplantSQL("SELECT SignaturUnit FROM Companys")
        myUnit = Con.ExecuteSCInt(Sql)


        If myUnit = eSignaturUnit.None Then
            'Prüfen ob noch eine Deutsche TSE existiert. Wert nachfolgend schreiben -> sollte irgendwann nciht mehr vorhanden sein
            Sql = "SELECT COUNT(*) FROM KontenSignatur WHERE TSEPubKey<>''"
            If Con.ExecuteSCInt(Sql) > 0 Then
                myUnit = eSignaturUnit.SignaturDE
            End If
        End If

        If myUnit = eSignaturUnit.None Then
            'Prüfen ob noch eine Deutsche TSE existiert. Wert nachfolgend schreiben -> sollte irgendwann nciht mehr vorhanden sein
            Sql = "SELECT COUNT(*) FROM Bills WHERE TSESerialNumber<>''"
            If Con.ExecuteSCInt(Sql) > 0 Then
                myUnit = eSignaturUnit.SignaturDE
            End If
        End If

        If myUnit = eSignaturUnit.None Then
            'Prüfen ob noch eine Österreichische TSE existiert. Wert nachfolgend schreiben -> sollte irgendwann nciht mehr vorhanden sein
            Sql = "SELECT COUNT(*) FROM BarsummenList"
            If Con.ExecuteSCInt(Sql) > 0 Then
                myUnit = eSignaturUnit.SignaturAT
            End If
        End If

        'Nur für die älteren Daten
        If myUnit = eSignaturUnit.None Then
            Sql = "SELECT Cashboxid FROM Fiskal"
            If Con.ExecuteSCString(Sql) <> "" Then
                'Österr. Signatureinheit eingetragen
                myUnit = eSignaturUnit.SignaturAT
            End If
        End If

        Return myUnit
    End Function
    ''' <summary>
    ''' The stored integer is converted implicitly to eTSEprovider, so a value outside 0 to 2 comes
    ''' back as an undefined enum value.
    ''' </summary>
    Public Function TSE_GetSignaturProvider() As eTSEprovider
        Dim Sql = Fl.ImplantSQL("SELECT SignaturUnitOperator FROM Companys")
        Return Con.ExecuteSCInt(Sql)
    End Function

    ''' <summary>
    ''' True when at least one workstation has both TSEInitial and TSEState non-zero.
    ''' </summary>
    Public Function TSE_CheckWorkstationSet(Optional pMobile As Boolean = False) As Boolean
        Dim retval As Boolean = False
        Dim sql As String


        sql = Fl.ImplantSQL("SELECT COUNT(WORKSTATIONS_ID) FROM WORKSTATIONS WHERE TSEInitial<>{#} AND TSEState<>{#} ", 0, 0)

        If Con.ExecuteSCInt(sql) > 0 Then retval = True

        Return retval

    End Function

    ''' <summary>
    ''' Same test as TSE_CheckWorkstationSet, restricted to one Workstations_ID.
    ''' </summary>
    Public Function TSE_CheckWorkstationID(ByVal pWorkstationID As String, Optional pMobile As Boolean = False) As Boolean
        Dim retval As Boolean = False
        Dim sql As String


        sql = Fl.ImplantSQL("SELECT COUNT(WORKSTATIONS_ID) FROM WORKSTATIONS WHERE WORKSTATIONS_ID={$} AND TSEInitial<>{#} AND TSEState<>{#} ", pWorkstationID, 0, 0)

        If Con.ExecuteSCInt(sql) > 0 Then retval = True

        Return retval

    End Function

    ''' <summary>
    ''' Returns the workstation's CRSerialNumber, or whatever ExecuteSCString yields when no row
    ''' matches.
    ''' </summary>
    Public Function TSE_GETSerialnumberFromWorkstationID(ByVal pWorkstationId As String) As String
        Dim mystr As String
        Dim sql As String

        sql = Fl.ImplantSQL("SELECT CRSerialNumber FROM Workstations WHERE Workstations_ID={$}", pWorkstationId)

        mystr = Con.ExecuteSCString(sql)

        Return mystr
    End Function
    Public Function TSE_GETWorkstationIdFromSerialnumber(ByVal pSerialnumber As String) As String
        Dim mystr As String
        Dim sql As String

        sql = Fl.ImplantSQL("SELECT Workstations_ID FROM Workstations WHERE CRSerialNumber={$}", pSerialnumber)

        mystr = Con.ExecuteSCString(sql)

        Return mystr
    End Function
#Region "Connection Handling"
    ''' <summary>
    ''' Sends a command to the DE signing program by inserting **COMMAND** in upper case into
    ''' TSESignatur and returns at once unless pWait is set. With pWait it polls up to 1000 times
    ''' every 0.2 seconds, about 200 seconds. An answer of OK or one starting with **CERTIFICATE**
    ''' returns True and copies the pField column into pResponse. "FAIL - reason" puts the reason
    ''' into pResponse and returns False. AT and None return True without touching the database.
    ''' </summary>
    Private Function Send_ConnectionCommand(pCommand As String, Optional ByRef pResponse As String = "", Optional pWait As Boolean = False, Optional pField As String = "Information") As Boolean
        Dim retval As Boolean = False
        Dim UnitUsed As eSignaturUnit
        Dim mysql As String
        UnitUsed = TSE_GetSignaturUnitCompany()
        If UnitUsed = eSignaturUnit.SignaturAT Then
            'Probably not needed
            retval = True
        ElseIf UnitUsed = eSignaturUnit.SignaturDE Then
            Dim befehl As String = "**" & pCommand.ToUpper & "**"
            mysql = Fl.ImplantSQL("INSERT INTO TSESignatur (Signatur) VALUES ({$});", befehl)
            Dim myNr = ConSig.ExecuteQKey(mysql)

            If pWait Then
                For i = 0 To 999
                    mysql = Fl.ImplantSQL("SELECT Signatur FROM TSESignatur WHERE ID={#} AND Erledigt={!}", myNr, True)
                    Dim sresult As String = ConSig.ExecuteSCString(mysql)

                    If sresult <> "" Then
                        If sresult.ToUpper = "OK" Then
                            retval = True
                            If Not pField = "" Then
                                ' pField is inserted into the SQL text as a column name, not as a
                                ' placeholder value.
                                mysql = Fl.ImplantSQL("SELECT " & pField & " FROM TSESignatur WHERE ID={#} AND Erledigt={!}", myNr, True)
                                pResponse = ConSig.ExecuteSCString(mysql)
                            End If

                        ElseIf sresult.StartsWith("**CERTIFICATE**") Then
                            retval = True
                            If Not pField = "" Then
                                mysql = Fl.ImplantSQL("SELECT " & pField & " FROM TSESignatur WHERE ID={#} AND Erledigt={!}", myNr, True)
                                pResponse = ConSig.ExecuteSCString(mysql)
                            End If
                        Else
                            Dim sFehler As String = "FAIL - "
                            If sresult.StartsWith(sFehler) Then
                                Dim sGrund As String = ""
                                sGrund = sresult.Remove(0, sFehler.Length)

                                pResponse = sGrund
                            End If
                            retval = False
                            Return retval
                        End If
                        Return retval
                    End If
                    Fl.waitSeconds(0.2)
                Next
                retval = False
                Return retval
            Else
                retval = True
                Return retval
            End If
        ElseIf UnitUsed = eSignaturUnit.None Then
            'Kein Signatur aktiv
            retval = True
            Return retval
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Sends OPEN without waiting for an answer, so True only means the command row was written.
    ''' gbl_TSE_ConnectionHold is set to True whatever the result.
    ''' </summary>
    Friend Function TSE_ConnectionStart() As Boolean
        Dim retval As Boolean
        Dim myCertifikat As String = ""
        retval = Send_ConnectionCommand("OPEN", myCertifikat, False, "Information")
        gbl_TSE_ConnectionHold = True
        Return retval
    End Function

    ''' <summary>
    ''' Sends CERTIFICATE and waits for the answer. The certificate is read from the Information
    ''' column, and "" is returned on timeout or failure. gbl_TSE_ConnectionHold is cleared
    ''' afterwards either way.
    ''' </summary>
    Friend Function TSE_GETLiveCertificate() As String
        Dim myCertifikat As String = ""
        Send_ConnectionCommand("CERTIFICATE", myCertifikat, True, "Information")
        gbl_TSE_ConnectionHold = False
        Return myCertifikat
    End Function
    ''' <summary>
    ''' Sends CLOSE without waiting and clears gbl_TSE_ConnectionHold whatever the result.
    ''' </summary>
    Friend Function TSE_ConnectionEnd() As Boolean
        Dim retval As Boolean
        Dim mystr As String = ""
        retval = Send_ConnectionCommand("CLOSE", mystr, False, "Information")
        gbl_TSE_ConnectionHold = False
        Return retval
    End Function
#End Region
#Region "Batchdatei-Funktionen"
    ''' <summary>
    ''' GetProcessesByName expects the name without the .exe extension. The current process is
    ''' counted too, so passing the program's own name returns True. Exceptions return False.
    ''' </summary>
    Friend Function AppPrevInstance(ByVal pExename As String) As Boolean
        Try
            If Process.GetProcessesByName(pExename).Length > 0 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Starts the file hidden with the single argument w. UseShellExecute must be False for output
    ''' redirection and CreateNoWindow. When pReadContent is set, ReadToEnd blocks until the process
    ''' closes its output. The return value is "OK", the captured output, or the exception message.
    ''' A 0.5-second pause follows in every case.
    ''' </summary>
    Friend Function StartBatch(pFilename As String, Optional pReadContent As Boolean = False) As String
        Dim RetValue As String = "Unbekanntes Problem ist aufgetreten"
        Try
            Dim pinfo As ProcessStartInfo = New ProcessStartInfo(pFilename)
            pinfo.WindowStyle = ProcessWindowStyle.Hidden
            pinfo.Arguments = "w"
            pinfo.RedirectStandardOutput = pReadContent
            pinfo.UseShellExecute = False
            ' Hidden command window!
            pinfo.CreateNoWindow = True
            If pReadContent = False Then
                Diagnostics.Process.Start(pinfo)
                RetValue = "OK"
            Else
                RetValue = Diagnostics.Process.Start(pinfo).StandardOutput.ReadToEnd()
            End If
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            RetValue = ex.Message
        Finally
            Fl.waitSeconds(0.5)
        End Try

        Return RetValue
    End Function
    ''' <summary>
    ''' Kills every process with that name (again without .exe). With pCheckProcessKilled it returns
    ''' whether any process was found, otherwise always True. An exception from Kill leaves the loop
    ''' early and propagates.
    ''' </summary>
    Friend Function KillBatch(pFilename As String, Optional pCheckProcessKilled As Boolean = True) As Boolean
        Dim Retvalue As Boolean = False
        Dim killed As Boolean = False
        For Each objProzess As Process In Process.GetProcessesByName(pFilename)
            objProzess.Kill()
            killed = True
        Next
        If pCheckProcessKilled = True Then
            Retvalue = killed
        Else
            Retvalue = True
        End If

        Return Retvalue
    End Function
#End Region
#Region "Protokoll"
    ''' <summary>
    ''' Writes a DE protocol entry of type Andere for the current user.
    ''' </summary>
    Friend Sub Schreib_TSE_Eintrag(pText As String)

        Schreibe_TSEEintrag(pText, "", eSignaturProtokollDB.SignaturDE, clsSignaturMessage.eSignaturMessage.Andere, True)

    End Sub
    ''' <summary>
    ''' Inserts one protocol row into the table chosen by pDBType and seals it with a SHA-1 hash,
    ''' like SchreibArbeitsProtokoll. The hash text is PosSig, the ID of the previous row, the new
    ''' ID, the timestamp text, the user and the work text, concatenated without separators. The
    ''' user falls back to Cnf.Users_ID, and empty text writes nothing.
    ''' </summary>
    Private Sub Schreibe_TSEEintrag(pWorkText As String, pUser As String, pDBType As eSignaturProtokollDB, Optional pMessageTyp As clsSignaturMessage.eSignaturMessage = clsSignaturMessage.eSignaturMessage.Andere, Optional ByVal pErfassungDaten As Boolean = True)
        Dim PProdID As String = ""
        Dim PSerienNr As String = ""
        Dim SBType As eSignierTyp = eSignierTyp.Kein
        Dim AESKey As String = ""
        Dim UserKennung As String = ""

        If pUser <> "" Then UserKennung = pUser Else UserKennung = Cnf.Users_ID

        If pWorkText = "" Then Exit Sub

        ' Passed through TeststringLen with 255, the limit the column can hold.
        pWorkText = Fl.TeststringLen(pWorkText, 255) 'Max laenge 255 in SL

        Dim myTablename As String = Get_MessageDB(pDBType)
        Dim DateT As Date = Now

        Dim sql As String = ""

        If pDBType = eSignaturProtokollDB.SignaturAT Then
            ' With pErfassungDaten the AT row also records the cash box ID, program version,
            ' signing type and AES key from Fiskal; otherwise those columns get empty or zero
            ' values.
            If pErfassungDaten Then
                Con.ExecuteSCString("SELECT CASHBOXID FROM Fiskal")
                PSerienNr = Con.ExecuteSCString("SELECT CASHBOXID FROM Fiskal")
                PProdID = Application.ProductVersion
                SBType = Con.ExecuteSCInt("SELECT Fiskaltyp FROM Fiskal")
                AESKey = Con.ExecuteSCString("SELECT Aeskey FROM Fiskal")
            End If
            sql = "INSERT INTO " & myTablename & " (Worktext,UsersID,Datum,MessageTyp,PVersion,CashboxID,SignaturTyp,AesKey) VALUES ({$},{$},{§},{#},{$},{$},{#},{$})"
            sql = Fl.ImplantSQL(sql, pWorkText, UserKennung, DateT, pMessageTyp, PProdID, PSerienNr, SBType, AESKey)

        ElseIf pDBType = eSignaturProtokollDB.SignaturDE Then
            If pErfassungDaten Then
                PSerienNr = Con.ExecuteSCString(Fl.ImplantSQL("SELECT TOP 1 CRSerialnumber FROM Fiskal"))
                PProdID = Application.ProductVersion
            End If
            sql = "INSERT INTO " & myTablename & " (WORKTEXT,USERID,DATUM,PROTOKOLLTYPE,ANZEIGETYP,MESSAGENUMBER) VALUES ({$},{$},{§},{#},{#},{#})"
            sql = Fl.ImplantSQL(sql, pWorkText, UserKennung, DateT, pMessageTyp, SBType, SBType)

        End If

        Dim mynr As Integer
        mynr = Con.ExecuteQKey(sql)

        ' The nearest lower ID in the same table is the previous entry and links the hash chain.
        ' The timestamp text depends on the culture, as in SchreibArbeitsProtokoll.
        sql = "SELECT TOP 1 id FROM " & myTablename & " WHERE id < {#} ORDER BY id DESC"

        sql = Fl.ImplantSQL(sql, mynr)

        Dim dbid As Integer

        dbid = Con.ExecuteSCInt(sql)

        'jetzt hash sammeln
        'nr Int: ID
        'TDAt DatumZeit: Zeitstempel
        '_WorkText: Text
        Dim hashText As String = "PosSig" & dbid.ToString & mynr.ToString & DateT.ToString & UserKennung & pWorkText

        Dim hashCode As String

        hashCode = SHA1StringHash(hashText)

        sql = Fl.ImplantSQL("UPDATE " & myTablename & " SET Hashcode={$} WHERE ID={#}", hashCode, mynr)
        Con.ExecuteNQ(sql)

    End Sub
    ''' <summary>
    ''' Returns "" for a value outside the enum, which would leave the table name in the SQL empty.
    ''' </summary>
    Private Function Get_MessageDB(ByVal pDBType As eSignaturProtokollDB) As String
        Dim retval As String = ""
        Select Case pDBType
            Case eSignaturProtokollDB.SignaturAT
                retval = "FiskalMessage"
            Case eSignaturProtokollDB.SignaturDE
                retval = "SignaturDEProtokoll"
        End Select

        Return retval
    End Function
#End Region
#Region "allgemeine Funktionen"
    ''' <summary>
    ''' Draws random serial numbers until CheckSerialAvailable finds one that no workstation uses.
    ''' It recurses on a collision, so each retry adds one call level.
    ''' </summary>
    Friend Function GenerateSerialNumberWorkstation() As String
        Dim retval As String = ""
        Dim myResult As String = GenerateRandomSerialNumber()
        If CheckSerialAvailable(myResult, "") Then
            Return myResult
        Else
            retval = GenerateSerialNumberWorkstation()
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Keeps the first three groups of a new GUID, giving PB- followed by 8, 4 and 4 lowercase hex
    ''' digits.
    ''' </summary>
    Private Function GenerateRandomSerialNumber() As String
        Dim myGUID As Guid
        myGUID = Guid.NewGuid()
        Dim myResult() = myGUID.ToString().Split("-")
        Return "PB-" & myResult(0) & "-" & myResult(1) & "-" & myResult(2)
    End Function

    ''' <summary>
    ''' Available means that no workstation row holds the serial. Passing a workstation ID excludes
    ''' that workstation's own row, so saving an unchanged serial again is allowed.
    ''' </summary>
    Friend Function CheckSerialAvailable(ByVal pNewSerialnumber As String, Optional ByVal pWorkstationID As String = "") As Boolean
        Dim retval As Boolean = False
        Dim sql As String
        sql = Fl.ImplantSQL("SELECT COUNT(ID) FROM WORKSTATIONS WHERE CRSERIALNUMBER={$}", pNewSerialnumber)
        If pWorkstationID <> "" Then
            sql = Fl.ImplantSQL("SELECT COUNT(ID) FROM WORKSTATIONS WHERE CRSERIALNUMBER={$} AND Workstations_ID<>{$}", pNewSerialnumber, pWorkstationID)
        End If

        If Con.ExecuteSCInt(sql) = 0 Then retval = True

        Return retval
    End Function

    ''' <summary>
    ''' Builds a random string of pLength characters. Each character takes four bytes from the
    ''' cryptographic generator and uses their value modulo the alphabet length. The full alphabet
    ''' has 63 characters, the digits-only one has 10, and pLength 0 or less gives "".
    ''' </summary>
    Friend Function GeneratePWString(ByVal pLength As Integer, Optional ByVal pOnlyNumbers As Boolean = False) As String
        Dim pwText As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ!abcdefghijklmnopqrstuvwxyz"
        If pOnlyNumbers Then pwText = "0123456789"

        Dim SBText As New System.Text.StringBuilder
        Dim zufallsBytes(3) As Byte

        Using myPW As New RNGCryptoServiceProvider
            For i = 0 To pLength - 1
                myPW.GetBytes(zufallsBytes)
                Dim zufall As UInteger = BitConverter.ToUInt32(zufallsBytes, 0)
                SBText.Append(pwText.Substring(CInt(zufall Mod CUInt(pwText.Length)), 1))
            Next
        End Using

        Return SBText.ToString()
    End Function
#End Region

End Class
