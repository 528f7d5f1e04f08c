' Shared helpers that read typed values from an OleDbDataReader or a DataRow and return a fixed
' default when the field holds DBNull: an empty string, 0, False or MinDatum. Each getter has a
' column-index and a field-name overload. The reader index overloads call the provider's typed
' getters, while the name overloads and all DataRow overloads take the Object from Item and let
' Visual Basic convert it. The remaining functions strip unwanted characters from numeric input
' strings, test strings for blankness and cut strings to a maximum length.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Public Class ClsFuncLib
    Private mSQLServer As Boolean = False
    ''' <summary>
    ''' Returns "" for DBNull. GetString works only if the column's provider type is already a
    ''' string; a numeric column read this way throws InvalidCastException instead of converting.
    ''' </summary>
    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As String
        Dim re As String = ""
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.GetString(Index)
        End If
        Return re
    End Function

    ''' <summary>
    ''' Unlike the index overload, any non-null value is converted with ToString, so a numeric 12
    ''' comes back as "12".
    ''' </summary>
    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As String
        Dim re As String = ""
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName).ToString
        End If
        Return re
    End Function

    ''' <summary>
    ''' GetInt32 requires a 32-bit integer column. Since 0 stands for DBNull, callers cannot tell a
    ''' stored 0 from a missing value.
    ''' </summary>
    Public Shared Function GetInt(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Int32
        Dim re As Int32 = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.GetInt32(Index)
        End If
        Return re
    End Function

    ''' <summary>
    ''' Item returns Object and the assignment converts it, so Int16 or numeric-string values also
    ''' work. A Double 2.5 becomes 2 and 3.5 becomes 4 under Visual Basic's rounding to even, and
    ''' values beyond the Int32 range throw OverflowException.
    ''' </summary>
    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Int32
        Dim re As Int32 = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    ''' <summary>
    ''' GetDouble needs a double column; a single or integer column throws rather than widening.
    ''' </summary>
    Public Shared Function GetDbl(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Double
        Dim re As Double = 0.0
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.GetDouble(Index)
        End If
        Return re
    End Function

    Public Shared Function GetDbl(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Double
        Dim re As Double = 0.0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    ''' <summary>
    ''' The Double literal 0.0 is converted to Decimal zero; GetDecimal demands a column already
    ''' typed decimal.
    ''' </summary>
    Public Shared Function GetDec(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Decimal
        Dim re As Decimal
        re = 0.0
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.GetDecimal(Index)
        End If
        Return re
    End Function

    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Decimal
        Dim re As Decimal = 0.0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    Public Shared Function GetSng(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Single
        Dim re As Single = 0.0
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.GetFloat(Index)
        End If
        Return re
    End Function

    ''' <summary>
    ''' A double field narrowed to Single keeps about seven significant digits, so 0.1234567891 is
    ''' read as roughly 0.1234568.
    ''' </summary>
    Public Shared Function GetSng(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Single
        Dim re As Single = 0.0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Boolean
        Dim re As Boolean = False
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.GetBoolean(Index)
        End If
        Return re
    End Function

    ''' <summary>
    ''' Because the Object is converted, a numeric field also works: 0 gives False and any other
    ''' number gives True.
    ''' </summary>
    Public Shared Function GetBool(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Boolean
        Dim re As Boolean = False
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    ''' <summary>
    ''' MinDatum is returned for DBNull, so callers detect a missing date by comparing against
    ''' MinDatum.
    ''' </summary>
    Public Shared Function GetDate(ByVal Index As Integer, ByVal DataOj As OleDbDataReader) As Date
        Dim re As Date = MinDatum
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.GetDateTime(Index)
        End If
        Return re
    End Function

    Public Shared Function GetDate(ByVal FeldName As String, ByVal DataOj As OleDbDataReader) As Date
        Dim re As Date = MinDatum
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    ''' <summary>
    ''' The DataRow overloads have no typed getters. Each one reads Item and converts the Object,
    ''' with the same DBNull defaults as the reader versions; here an Integer 5 becomes "5".
    ''' </summary>
    Public Shared Function GetString(ByVal Index As Integer, ByVal DataOj As DataRow) As String
        Dim re As String = ""
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.Item(Index)
        End If
        Return re
    End Function

    Public Shared Function GetString(ByVal FeldName As String, ByVal DataOj As DataRow) As String
        Dim re As String = ""
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName).ToString
        End If
        Return re
    End Function

    Public Shared Function GetInt(ByVal Index As Integer, ByVal DataOj As DataRow) As Int32
        Dim re As Int32 = 0
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.Item(Index)
        End If
        Return re
    End Function

    Public Shared Function GetInt(ByVal FeldName As String, ByVal DataOj As DataRow) As Int32
        Dim re As Int32 = 0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    Public Shared Function GetDec(ByVal Index As Integer, ByVal DataOj As DataRow) As Decimal
        Dim re As Decimal
        re = 0.0
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.Item(Index)
        End If
        Return re
    End Function

    Public Shared Function GetDec(ByVal FeldName As String, ByVal DataOj As DataRow) As Decimal
        Dim re As Decimal
        re = 0.0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    Public Shared Function GetSng(ByVal Index As Integer, ByVal DataOj As DataRow) As Single
        Dim re As Single = 0.0
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.Item(Index)
        End If
        Return re
    End Function

    Public Shared Function GetSng(ByVal FeldName As String, ByVal DataOj As DataRow) As Single
        Dim re As Single = 0.0
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    Public Shared Function GetBool(ByVal Index As Integer, ByVal DataOj As DataRow) As Boolean
        Dim re As Boolean = False
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.Item(Index)
        End If
        Return re
    End Function

    Public Shared Function GetBool(ByVal FeldName As String, ByVal DataOj As DataRow) As Boolean
        Dim re As Boolean = False
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    Public Shared Function GetDate(ByVal Index As Integer, ByVal DataOj As DataRow) As Date
        Dim re As Date = MinDatum
        If Not IsDBNull(DataOj.Item(Index)) Then
            re = DataOj.Item(Index)
        End If
        Return re
    End Function

    Public Shared Function GetDate(ByVal FeldName As String, ByVal DataOj As DataRow) As Date
        Dim re As Date = MinDatum
        If Not IsDBNull(DataOj.Item(FeldName)) Then
            re = DataOj.Item(FeldName)
        End If
        Return re
    End Function

    ''' <summary>
    ''' Keeps only digits, '.', ',' and '-', then collapses repeated runs of each, so "EUR
    ''' -1.234,,5" becomes "-1.234,5". Positions are not checked, so "1-2" survives and the result
    ''' need not parse as a number.
    ''' </summary>
    Public Shared Function ClearNumericStringToFload(ByVal InSt As String) As String
        ' Static makes one Regex instance per function, built on the first call and reused
        ' afterwards.
        Static reg As New Regex("[^0-9.,-]")
        Dim reStr As String = ""
        ' An empty input skips the regex and returns "".
        If InSt.Length > 0 Then
            reStr = reg.Replace(InSt, "")
            ' A single Replace is not enough: "---" becomes "--" after one pass because matches do
            ' not overlap, so the loop repeats until no pair is left.
            While reStr.IndexOf("--") > -1
                reStr = reStr.Replace("--", "-")
            End While
            While reStr.IndexOf(",,") > -1
                reStr = reStr.Replace(",,", ",")
            End While
            While reStr.IndexOf("..") > -1
                reStr = reStr.Replace("..", ".")
            End While

        End If
        Return reStr
    End Function
    ''' <summary>
    ''' Works like the float variant but also drops separators, so "ab--5x" becomes "-5" and "1.5"
    ''' becomes "15".
    ''' </summary>
    Public Shared Function ClearNumericStringToInt(ByVal InSt As String) As String
        Static reg As New Regex("[^0-9-]")
        Dim reStr As String = ""
        If InSt.Length > 0 Then
            reStr = reg.Replace(InSt, "")
            While reStr.IndexOf("--") > -1
                reStr = reStr.Replace("--", "-")
            End While
        End If
        Return reStr
    End Function

    ''' <summary>
    ''' Keeps digits only: the sign and separators vanish, so "-12.5" becomes "125", not the
    ''' absolute value 12.5.
    ''' </summary>
    Public Shared Function ClearNumericStringToAbs(ByVal InSt As String) As String
        Static reg As New Regex("[^0-9]")
        Dim reStr As String = ""
        If InSt.Length > 0 Then
            reStr = reg.Replace(InSt, "")
        End If
        Return reStr
    End Function

    ''' <summary>
    ''' True for Nothing, "" and whitespace-only strings. The Nothing test comes first, so Trim is
    ''' never called on Nothing.
    ''' </summary>
    Public Shared Function IsLeerStr(ByVal TestString As String) As Boolean
        If Not IsNothing(TestString) Then
            If TestString.Trim().Length = 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Instance method, unlike the rest. An SLen of 0 or less leaves the string unchanged;
    ''' otherwise longer strings are cut, so "Rechnung" with 4 gives "Rech".
    ''' </summary>
    Public Function TeststringLen(ByVal TString As String, ByVal SLen As Integer) As String
        If SLen > 0 And TString.Length > SLen Then
            TString = TString.Substring(0, SLen)
        End If
        Return TString
    End Function

End Class
