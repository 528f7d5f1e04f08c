''' <summary>
''' Keeps a list of feature entries from the Merkmale table. With AlleLesen True, the constructor
''' loads the rows and then their picture files. FindItem and GetImage match names while ignoring
''' case and surrounding spaces, and stop at the first match. FindItem stores its hit in
''' FoundMerkmal, so callers read FoundMerkmal right after a True result.
''' </summary>
Friend Class clsMerkmale
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' Serves as the loop variable for every For Each in this class, so each search or load
    ''' overwrites it.
    ''' </summary>
    Private MM As clsMerkmal
    Private mFoundMerkmal As clsMerkmal
#Region "New"
    Friend Sub New(ByVal AlleLesen As Boolean)
        List.Clear()
        If AlleLesen Then
            LeseMerkmale()
        End If
    End Sub
#End Region
#Region "Standard-Routinen"
    Friend Sub [add](ByVal Merkmal As clsMerkmal)
        List.Add(Merkmal)
    End Sub
    ''' <summary>
    ''' A failed search leaves mFoundMerkmal unchanged, so FoundMerkmal may still hold an earlier
    ''' hit after a False result.
    ''' </summary>
    Friend Function FindItem(ByVal Merkmal As String) As Boolean
        Dim ReturnValue As Boolean = False
        For Each MM In List
            If MM.Merkmal.Trim.ToUpper = Merkmal.Trim.ToUpper Then
                mFoundMerkmal = MM
                ReturnValue = True
                Exit For
            End If
        Next
        Return (ReturnValue)
    End Function
    Friend Function GetImage(ByVal Merkmal As String) As Image
        Dim ReturnValue As Image = Nothing
        For Each MM In List
            ' A name match without a loaded picture is passed over; Nothing is returned when no
            ' entry qualifies.
            If MM.Merkmal.Trim.ToUpper = Merkmal.Trim.ToUpper And MM.IsPicture Then
                ReturnValue = MM.Picture
                Exit For
            End If
        Next
        Return (ReturnValue)
    End Function
    Friend ReadOnly Property FoundMerkmal() As clsMerkmal
        Get
            Return (mFoundMerkmal)
        End Get
    End Property
#End Region
#Region "Lesen"
    Private Sub LeseMerkmale()
        Static IsActive As Boolean
        If IsActive = False Then
            IsActive = True
            Try
                Dim ReadSQL As String = "SELECT Merkmal, Picture FROM Merkmale;"
                Dim BertragReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
                While BertragReader.Read
                    MM = New clsMerkmal
                    With MM
                        .Merkmal = Fl.GetString(0, BertragReader)
                        .PictureDatei = Fl.GetString(1, BertragReader)
                    End With
                    List.Add(MM)
                End While
                Con.ReaderClos(BertragReader)
                If List.Count > 0 Then LoadPictures()
            Catch ex As Exception
                gbl_ErrorBehandelt = True
                MeldeDatenbankError()
                Application.Exit()
                End
            End Try
            IsActive = False
        End If
    End Sub
    Private Sub LoadPictures()
        For Each MM In List
            With MM
                .IsPicture = False
                Dim DateiName As String = .PictureDatei.Trim
                ' An entry with an empty path keeps IsPicture False and no Picture.
                If DateiName.Length <= 0 Then Continue For
                If System.IO.File.Exists(DateiName) Then
                    Try
                        Dim RoomSignImage As Image = Fl.BildAusDatei(DateiName)
                        .Picture = RoomSignImage
                        .IsPicture = True
                        Continue For
                    Catch
                        gbl_ErrorBehandelt = True
                        .IsPicture = False
                        Continue For
                    End Try
                Else
                    ' When the stored path does not exist, only the part from the last backslash
                    ' is kept and looked up under gbl_AppPfad followed by RoomSign. For example,
                    ' "C:\Bilder\Bad.png" gives index 9 and Substring "\Bad.png", so the candidate
                    ' is gbl_AppPfad & "RoomSign\Bad.png".
                    Dim Index1 As Integer = DateiName.LastIndexOf("\")
                    ' A name without a backslash, or with one only at index 0, gets no fallback
                    ' and stays without a picture.
                    If Index1 > 0 Then
                        Dim NewFileName As String = gbl_AppPfad & "RoomSign" & DateiName.Substring(Index1)
                        If System.IO.File.Exists(NewFileName) Then
                            Try
                                Dim RoomSignImage As Image = Fl.BildAusDatei(NewFileName)
                                .Picture = RoomSignImage
                                .IsPicture = True
                            Catch
                                gbl_ErrorBehandelt = True
                                .IsPicture = False
                            End Try
                        End If
                    End If
                End If
            End With
        Next
    End Sub
#End Region
End Class
