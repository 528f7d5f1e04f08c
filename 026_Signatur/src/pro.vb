' Builds a text log in a module-level list and writes it to TSE_Signatur.txt in the current
' working directory. Each formatting helper wraps its input in markers, and some add a timestamp,
' then passes it to CommandList_Add. CommandList_Add stores non-blank text and saves at once.
' Saving happens only while pp.TSELog is True. The pending entries go first, then a separator,
' then the old file content, so the newest entries appear at the top. The list is then emptied.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

Module pro
    Private mCommandLists As New List(Of String)
    Public Sub CommandList_AddBegin()

    End Sub
    Public Sub CommandList_AddEnd()
        CommandList_Add("-------------------------------------------------" & vbNewLine & "-------------------------------------------------" & vbNewLine & "ECR END" & vbNewLine & "-------------------------------------------------" & vbNewLine & "-------------------------------------------------" & vbNewLine & vbNewLine)
    End Sub

    Public Sub CommandList_AddJson(pJson As String)
        If pJson.Trim <> "" Then
            CommandList_Add("-----------------------------------" & vbNewLine & "---- JSON ----" & vbNewLine & pJson.Trim & vbNewLine & "-----------------------------------" & vbNewLine & "-----------------------------------" & vbNewLine)
        End If
    End Sub
    Public Sub CommandList_AddSend(pSendLine As String)
        If pSendLine.Trim <> "" Then
            ' The format uses a 12-hour clock with milliseconds and an AM/PM designator.
            CommandList_Add("ECR>>>>>" & vbNewLine & Date.Now.ToString("MM/dd/yy hh:mm:ss.fff tt") & vbNewLine & pSendLine.Trim & vbNewLine & ">>>>>-----------------------------------" & vbNewLine)
        End If
    End Sub
    Public Sub CommandList_AddDoku(pSendLine As String)
        If pSendLine.Trim <> "" Then
            CommandList_Add("<>" & vbNewLine & pSendLine.Trim & vbNewLine & Date.Now.ToString("MM/dd/yy hh:mm:ss.fff tt") & vbNewLine & "<>-----------------------------------" & vbNewLine)
        End If
    End Sub
    Public Sub CommandList_AddReceive(pReceiveLine As String)
        ' Null characters are removed before the blank check, so a buffer padded only with nulls
        ' is dropped.
        If pReceiveLine.Replace(vbNullChar, "").Trim <> "" Then
            CommandList_Add("TSE<<<<<" & vbNewLine & Date.Now.ToString("MM/dd/yy hh:mm:ss.fff tt") & vbNewLine & pReceiveLine.Replace(vbNullChar, "").Trim & vbNewLine & "<<<<<-----------------------------------" & vbNewLine)
        End If
    End Sub
    Public Sub CommandList_Add(pNewLine As String)
        If pNewLine.Replace(vbNullChar, "").Trim <> "" Then
            mCommandLists.Add(pNewLine)
        End If
        ' Save runs even when the text was rejected as blank.
        CommandList_Save()
    End Sub
    Public Sub CommandList_Clear()
        mCommandLists.Clear()
    End Sub
    Public Sub CommandList_Save()
        If IsNothing(mCommandLists) = False Then
            Dim mFile As String = "TSE_Signatur.txt"
            Try
                ' While logging is off, nothing is written and the list is not cleared, so entries
                ' keep accumulating.
                If pp.TSELog = True Then
                    Dim mOldText As String = ""
                    If File.Exists(mFile) Then
                        mOldText = File.ReadAllText(mFile)
                    End If

                    Dim mLines As New List(Of String)(mCommandLists)
                    mLines.Add("------------------------------------------------------------------" & vbNewLine)
                    mLines.Add(mOldText & vbNewLine)
                    ' WriteAllLines adds a line break after each element, on top of the vbNewLine
                    ' already in it.
                    File.WriteAllLines(mFile, mLines)
                    ' Clearing after the write keeps entries from being written again. On an
                    ' exception this is skipped, so the entries are retried on the next save.
                    CommandList_Clear()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If

    End Sub


End Module
