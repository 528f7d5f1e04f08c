' Turns database fields into plain .NET values, using a fixed fallback when the field is DBNull,
' and strips typed-in text down to number-like strings. Each value type has two overloads per
' source: one by column ordinal and one by column name, for both OleDbDataReader and DataRow.
' Every getter reads the field once to test for DBNull and then again to return it, so a reader
' must already be positioned on a row by Read. The fallbacks are "", 0, False or the shared
' MinDatum date. The string helpers keep no state apart from their cached regular expressions.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Public Class ClsFuncLib

    ' ###############################################################
    ' ## DataReader routines so wie sie aus der Ausbildung stammen ##
    ' ###############################################################

    ' --- Get Datentyp <String> --------------------------
    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As OleDb.OleDbDataReader) As String
        ' The ordinal overload calls the reader's typed GetString, which does no conversion, so
        ' the column at Index must really hold text; only DBNull falls back to "".
        Dim Dummy As String = ""

        If Not IsDBNull(DataOj(Index)) Then
            Return DataOj.GetString(Index)
        End If

        Return Dummy
    End Function

    ''' <summary>
    ''' The name overload converts with ToString instead, so a non-null number or date comes back as
    ''' text in current-culture formatting rather than throwing.
    ''' </summary>
    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As OleDb.OleDbDataReader) As String
        Dim Dummy As String = ""

        If Not IsDBNull(DataOj(FeldName)) Then
            Return DataOj(FeldName).ToString
        End If

        Return Dummy
    End Function


    ' --- Get Datentyp <Integer> --------------------------
    Public Shared Function GetInt(ByVal Index As Integer, ByVal DataOj As OleDb.OleDbDataReader) As Integer
        Dim Dummy As Integer = 0

        ' GetInt32 requires an Integer column, and a Long or Decimal column throws here; the name
        ' overload below goes through CInt and converts instead.
        If Not IsDBNull(DataOj(Index)) Then
            Return DataOj.GetInt32(Index)
        End If

        Return Dummy
    End Function

    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As OleDb.OleDbDataReader) As Integer
        Dim Dummy As Integer = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            ' CInt rounds fractions to the nearest even number, so 2.5 gives 2 and 3.5 gives 4; a
            ' non-numeric text value throws.
            Return CInt(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <Double> --------------------------
    Public Shared Function GetDbl(ByVal Index As Integer, ByVal DataOj As OleDb.OleDbDataReader) As Double
        Dim Dummy As Double = 0.0

        If Not IsDBNull(DataOj(Index)) Then
            ' GetDouble, GetDecimal and GetFloat further down each need the column's exact
            ' provider type; a Single column is not widened to Double by this call.
            Return DataOj.GetDouble(Index)
        End If

        Return Dummy
    End Function

    Public Shared Function GetDbl(ByVal FeldName As String, ByVal DataOj As OleDb.OleDbDataReader) As Double
        Dim Dummy As Double = 0.0

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CDbl(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <Decimal> --------------------------
    Public Shared Function GetDec(ByVal Index As Integer, ByVal DataOj As OleDb.OleDbDataReader) As Decimal
        Dim Dummy As Decimal = 0

        If Not IsDBNull(DataOj(Index)) Then
            Return DataOj.GetDecimal(Index)
        End If

        Return Dummy
    End Function

    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As OleDb.OleDbDataReader) As Decimal
        Dim Dummy As Decimal = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CDec(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <Single> --------------------------
    Public Shared Function GetSng(ByVal Index As Integer, ByVal DataOj As OleDb.OleDbDataReader) As Single
        Dim Dummy As Single = 0

        If Not IsDBNull(DataOj(Index)) Then
            Return DataOj.GetFloat(Index)
        End If

        Return Dummy
    End Function

    Public Shared Function GetSng(ByVal FeldName As String, ByVal DataOj As OleDb.OleDbDataReader) As Single
        Dim Dummy As Single = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CSng(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <Boolean> --------------------------
    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As OleDb.OleDbDataReader) As Boolean
        Dim Dummy As Boolean = False

        If Not IsDBNull(DataOj(Index)) Then
            Return DataOj.GetBoolean(Index)
        End If

        Return Dummy
    End Function

    Public Shared Function GetBool(ByVal FeldName As String, ByVal DataOj As OleDb.OleDbDataReader) As Boolean
        Dim Dummy As Boolean = False

        If Not IsDBNull(DataOj(FeldName)) Then
            ' CBool accepts Boolean values, "True"/"False" text and numbers, and any non-zero
            ' number gives True.
            Return CBool(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <DateTime> --------------------------
    Public Shared Function GetDate(ByVal Index As Integer, ByVal DataOj As OleDb.OleDbDataReader) As Date
        ' A missing date comes back as MinDatum rather than Nothing, so callers detect an empty
        ' date by comparing against MinDatum.
        Dim Dummy As Date = MinDatum

        If Not IsDBNull(DataOj(Index)) Then
            Return DataOj.GetDateTime(Index)
        End If

        Return Dummy
    End Function

    Public Shared Function GetDate(ByVal FeldName As String, ByVal DataOj As OleDb.OleDbDataReader) As Date
        Dim Dummy As Date = MinDatum

        If Not IsDBNull(DataOj(FeldName)) Then
            ' The Object value is converted to Date implicitly; a text column holding a date
            ' string is parsed, and other types throw InvalidCastException.
            Return DataOj(FeldName)
        End If

        Return Dummy
    End Function

    ' #########################################################
    ' ## DataRow routines nicht typsicher                    ##
    ' #########################################################

    ' --- Get Datentyp <String> --------------------------
    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As System.Data.DataRow) As String
        ' The DataRow overloads all use VB conversion functions rather than typed getters, so any
        ' convertible column type works; an unknown name or an index out of range throws from the
        ' row indexer before the DBNull test.
        Dim Dummy As String = ""

        If Not IsDBNull(DataOj(Index)) Then
            Return CStr(DataOj(Index))
        End If

        Return Dummy
    End Function

    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As System.Data.DataRow) As String
        Dim Dummy As String = ""

        If Not IsDBNull(DataOj(FeldName)) Then
            Return DataOj(FeldName).ToString
        End If

        Return Dummy
    End Function


    ' --- Get Datentyp <Integer> --------------------------
    Public Shared Function GetInt(ByVal Index As Integer, ByVal DataOj As System.Data.DataRow) As Integer
        Dim Dummy As Integer = 0

        If Not IsDBNull(DataOj(Index)) Then
            ' A value outside the Integer range raises OverflowException instead of being clipped.
            Return CInt(DataOj(Index))
        End If

        Return Dummy
    End Function

    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As System.Data.DataRow) As Integer
        Dim Dummy As Integer = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CInt(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <Decimal> --------------------------
    Public Shared Function GetDec(ByVal Index As Integer, ByVal DataOj As System.Data.DataRow) As Decimal
        Dim Dummy As Decimal = 0

        If Not IsDBNull(DataOj(Index)) Then
            Return CDec(DataOj(Index))
        End If

        Return Dummy
    End Function

    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As System.Data.DataRow) As Decimal
        Dim Dummy As Decimal = 0

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CDec(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <Single> --------------------------
    Public Shared Function GetSng(ByVal Index As Integer, ByVal DataOj As System.Data.DataRow) As Single
        Dim Dummy As Single = 0.0

        If Not IsDBNull(DataOj(Index)) Then
            Return CSng(DataOj(Index))
        End If

        Return Dummy
    End Function

    Public Shared Function GetSng(ByVal FeldName As String, ByVal DataOj As System.Data.DataRow) As Single
        Dim Dummy As Single = 0.0

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CSng(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <Boolean> --------------------------
    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As System.Data.DataRow) As Boolean
        Dim Dummy As Boolean = False

        If Not IsDBNull(DataOj(Index)) Then
            Return CBool(DataOj(Index))
        End If

        Return Dummy
    End Function

    Public Shared Function GetBool(ByVal FeldName As String, ByVal DataOj As System.Data.DataRow) As Boolean
        Dim Dummy As Boolean = False

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CBool(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' --- Get Datentyp <DateTime> --------------------------
    Public Shared Function GetDate(ByVal Index As Integer, ByVal DataOj As System.Data.DataRow) As Date
        Dim Dummy As Date = MinDatum

        If Not IsDBNull(DataOj(Index)) Then
            ' CDate takes Date values directly and parses date strings with the current culture.
            Return CDate(DataOj(Index))
        End If

        Return Dummy
    End Function

    Public Shared Function GetDate(ByVal FeldName As String, ByVal DataOj As System.Data.DataRow) As Date
        Dim Dummy As Date = MinDatum

        If Not IsDBNull(DataOj(FeldName)) Then
            Return CDate(DataOj(FeldName))
        End If

        Return Dummy
    End Function

    ' ########################################################
    ' ## Hier beginnen die Funktionen zur Stringbehandlung! ##
    ' ########################################################
    Public Shared Function ClearNumericStringToFload(ByVal InSt As String) As String
        ' Static makes the expression get built on the first call and reused by later calls; the
        ' class removes everything except digits, dot, comma and minus.
        Static MyRegExFloat As New Regex("[^0-9.,-]")
        Dim Dummy As String = ""

        ' InSt must not be Nothing because Length is read directly; an empty string returns "".
        If InSt.Length > 0 Then
            Dummy = MyRegExFloat.Replace(InSt, "")

            ' One Replace pass turns "---" into "--", so the loop repeats until no pair remains
            ' and any run shrinks to a single sign, e.g. "x--12,,5 €" becomes "--12,,5" and then
            ' "-12,5".
            While Dummy.IndexOf("--") > -1
                Dummy = Dummy.Replace("--", "-")
            End While

            While Dummy.IndexOf(",,") > -1
                Dummy = Dummy.Replace(",,", ",")
            End While

            ' Only runs of the same character are collapsed; mixed separators such as "1.234,5" or
            ' an inner minus as in "1-2" are kept, so the result may still not parse as a number.
            While Dummy.IndexOf("..") > -1
                Dummy = Dummy.Replace("..", ".")
            End While

        End If

        Return Dummy
    End Function

    Public Shared Function ClearNumericStringToInt(ByVal InSt As String) As String
        ' Dot and comma are removed here as well, so "12,5" becomes "125" rather than 12.
        Static MyRegExInt As New Regex("[^0-9-]")
        Dim Dummy As String = ""

        If InSt.Length > 0 Then
            Dummy = MyRegExInt.Replace(InSt, "")

            While Dummy.IndexOf("--") > -1
                Dummy = Dummy.Replace("--", "-")
            End While
        End If

        Return Dummy
    End Function

    Public Shared Function ClearNumericStringToAbs(ByVal InSt As String) As String
        ' Only digits survive, so the sign is lost: "-42 kg" becomes "42".
        Static MyRegExInt As New Regex("[^0-9]")
        Dim Dummy As String = ""

        If InSt.Length > 0 Then
            Dummy = MyRegExInt.Replace(InSt, "")
        End If

        Return Dummy
    End Function

    Private mSQLServer As Boolean = False

    ''' <summary>
    ''' Nothing, "" and whitespace-only text such as "   " all count as empty; any other visible
    ''' character gives False.
    ''' </summary>
    Public Shared Function IsLeerStr(ByVal TestString As String) As Boolean

        If Not IsNothing(TestString) Then
            If TestString.Trim.Length = 0 Then
                Return True
            End If

            ' --- Raus -----------------------------------
            Return False
        Else
            Return True
        End If
    End Function

#Region "Stringverarbeitung"
    ' --- Ermittelt den String mit der Lenge SLen -------

    Public Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String

        ' Unlike the rest this is an instance method. An SLen of 0 or less returns the text
        ' unchanged; otherwise it keeps the first SLen characters, e.g. "Hallo Welt" with 5 gives
        ' "Hallo". And evaluates both sides, so TString must not be Nothing even when SLen is 0.
        If SLen > 0 And TString.Length > SLen Then
            TString = TString.Substring(0, SLen)
        End If

        ' Raus
        Return TString
    End Function


#End Region

End Class
