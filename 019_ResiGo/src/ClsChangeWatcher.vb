' Raises Neu whenever NewRes.txt in the application folder is written. Handlers run on a
' FileSystemWatcher thread-pool thread, not the UI thread.
Imports System.IO

Public Class ClsChangeWatcher
    Public Event Neu()
    
    Private watcher As New FileSystemWatcher
    
    Public Sub New()
        watcher.Path = gbl_AppPfad.Replace("\"c, Path.DirectorySeparatorChar) ' Mono watches no path with backslashes (MONO_IOMAP does not reach it).
        watcher.Filter = "NewRes.txt"
        watcher.NotifyFilter = NotifyFilters.LastWrite            
        watcher.EnableRaisingEvents = True
        AddHandler watcher.Changed, AddressOf Aenderung     
    End Sub
    
    Private Sub Aenderung(ByVal source As Object, ByVal e As FileSystemEventArgs)
        RaiseEvent Neu()
    End Sub  

End Class
