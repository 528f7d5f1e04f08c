''' <summary>
''' Keeps record locks in the SatzSperren table, keyed by area, name and value. Each lock row also
''' stores the computer, user and time. DarfIch takes a lock if none exists. Freigeben removes one
''' lock, and SperreAufhebenComputer removes all locks of this computer. Each method guards itself
''' with a static flag, so a nested call on the same instance returns at once and does nothing.
''' </summary>
Friend Class ClsSatzsperre
    Private mDarfIch As Boolean = False
    Private mBereich As String = ""
    Private mName As String = ""
    Private mWert As String = ""
    Private mPcName As String
    Private mUser As String
    Private mComputer As String
    Private mDatum As Date

    Friend Sub Freigeben(ByVal Bereich As String, ByVal Name As String, ByVal Wert As String)
        ' A Static local in an instance method is held per instance. A call made while one is
        ' still running exits without deleting.
        Static Dr As Boolean
        If Dr Then Exit Sub
        Dr = True
        mBereich = Bereich
        mName = Name
        mWert = Wert
        Dim SQL As String
        ' The lock is removed whichever computer or user holds it.
        SQL = "DELETE FROM Satzsperren WHERE Bereich={$} AND Name={$} AND Wert={$};"
        SQL = Fl.ImplantSQL(SQL, {mBereich, mName, mWert})
        Con.ExecuteNQ(SQL)
        Dr = False
    End Sub
    Friend Sub SperreAufhebenComputer()
        Static Dr As Boolean
        If Dr Then Exit Sub
        Dr = True
        mComputer = SystemInformation.ComputerName
        Dim SQL As String
        ' Clears every lock this machine holds, whatever area or user it belongs to.
        SQL = "DELETE FROM Satzsperren WHERE Computer={$};"
        SQL = Fl.ImplantSQL(SQL, {mComputer})
        Con.ExecuteNQ(SQL)
        Dr = False
    End Sub
    Friend Function DarfIch(ByVal Bereich As String, ByVal Name As String, ByVal Wert As String, Optional ByVal mitMessage As Boolean = True) As Boolean
        Static Dr As Boolean
        ' A nested call returns the Boolean default False.
        If Dr Then Exit Function
        Dr = True
        mBereich = Bereich
        mName = Name
        mWert = Wert
        ' If any key part is empty, no lock is stored and the call grants access.
        If mBereich.Length > 0 And mName.Length > 0 And mWert.Length > 0 Then
            Dim SQL As String = ""
            Dim Gesperrt As Boolean = False
            Dim PC, User As String
            Dim Datum As Date
            PC = ""
            User = ""
            mUser = Cnf.UserName
            mComputer = SystemInformation.ComputerName
            SQL = "SELECT Computer, Anwender, Datum FROM SatzSperren WHERE Bereich={$} AND Name={$} AND Wert={$};"
            SQL = Fl.ImplantSQL(SQL, {mBereich, mName, mWert})
            Dim Reader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
            ' Any matching row counts as locked. If there are several, the last row read supplies
            ' the holder shown in message 38.
            Do While Reader.Read
                PC = Fl.GetString(0, Reader)
                User = Fl.GetString(1, Reader)
                Datum = Fl.GetDate(2, Reader)
                Gesperrt = True
            Loop
            Con.ReaderClos(Reader)
            If Not Gesperrt Then
                mDatum = Date.Now
                SQL = "INSERT INTO SatzSperren (Computer, Anwender, Datum, Bereich, Name, Wert) VALUES ({$},{$},{§},{$},{$},{$});"
                SQL = Fl.ImplantSQL(SQL, {mComputer, mUser, mDatum, mBereich, mName, mWert})
                Con.ExecuteNQ(SQL)
                mDarfIch = True
            Else
                With Mel
                    ' Both branches deny access, including when the lock belongs to this computer
                    ' or user. Message 38 is shown only when mitMessage is True.
                    If PC <> mComputer And User <> mUser Then
                        mDarfIch = False
                        If mitMessage Then
                            .Variablele_1 = PC
                            .Variablele_2 = User
                            .Variablele_3 = Datum.ToString
                            .Message(38)
                        End If
                    Else
                        If mitMessage Then
                            .Variablele_1 = PC
                            .Variablele_2 = User
                            .Variablele_3 = Datum.ToString
                            .Message(38)
                        End If
                        mDarfIch = False
                    End If
                End With
            End If
        Else
            mDarfIch = True
        End If
        Dr = False
        Return mDarfIch
    End Function
End Class
