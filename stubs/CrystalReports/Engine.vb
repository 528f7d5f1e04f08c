' Stand-in for the Crystal Reports engine (CrystalDecisions.*, a report renderer not to be had here).
' A ReportDocument keeps the layout file's name and the data handed to it; the layout itself (a
' binary .rpt) is not read, so the report has no text objects, and the viewer shows the data as
' tables. Only the members the callers use.
Imports System.ComponentModel

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits Component

        Private mFileName As String = ""
        Private mDataSource As Object
        Private ReadOnly mDefinition As New ReportDefinition()

        Public ReadOnly Property FileName As String
            Get
                Return mFileName
            End Get
        End Property

        Public ReadOnly Property DataSource As Object
            Get
                Return mDataSource
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return mDefinition
            End Get
        End Property

        ''' <summary>
        ''' Only checks that the file exists and keeps its name; unlike the real engine, nothing
        ''' fills ReportDefinition, whose Sections and ReportObjects stay empty.
        ''' </summary>
        Public Overridable Sub Load(filename As String)
            If Not IO.File.Exists(filename) Then
                Throw New EngineException("Load report failed: " & filename)
            End If
            mFileName = filename
        End Sub

        ''' <summary>
        ''' Any object is kept as it is, without a check; GetTables shows only a DataSet or a
        ''' DataTable.
        ''' </summary>
        Public Sub SetDataSource(dataSet As Object)
            mDataSource = dataSet
        End Sub

        ''' <summary>The tables of the data source, for the viewer.</summary>
        Public Function GetTables() As List(Of DataTable)
            Dim l As New List(Of DataTable)
            If TypeOf mDataSource Is DataSet Then
                For Each t As DataTable In CType(mDataSource, DataSet).Tables
                    l.Add(t)
                Next
            ElseIf TypeOf mDataSource Is DataTable Then
                l.Add(CType(mDataSource, DataTable))
            End If
            Return l
        End Function
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections()
        Public ReadOnly Property ReportObjects As New ReportObjects()
    End Class

    Public Class Sections
        Inherits List(Of Section)
    End Class

    Public Class Section
        Public Property Name As String = ""
        Public ReadOnly Property ReportObjects As New ReportObjects()
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    Public MustInherit Class ReportObject
        Public Property Name As String = ""
        Public MustOverride ReadOnly Property Kind As [Shared].ReportObjectKind
    End Class

    Public Class TextObject
        Inherits ReportObject
        Public Property Text As String = ""
        Public Overrides ReadOnly Property Kind As [Shared].ReportObjectKind
            Get
                Return [Shared].ReportObjectKind.TextObject
            End Get
        End Property
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Public Property SubreportName As String = ""
        Friend Property Subreport As New ReportDocument()
        Public Overrides ReadOnly Property Kind As [Shared].ReportObjectKind
            Get
                Return [Shared].ReportObjectKind.SubreportObject
            End Get
        End Property
        ''' <summary>
        ''' The name is ignored and the same Subreport document comes back on each call, where the
        ''' real engine opens the subreport that the name gives.
        ''' </summary>
        Public Function OpenSubreport(subreportName As String) As ReportDocument
            Return Subreport
        End Function
    End Class

    Public Class EngineException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Shared
    Public Enum ReportObjectKind
        FieldObject
        TextObject
        LineObject
        BoxObject
        SubreportObject
        PictureObject
    End Enum

    Public Class RequestContext
    End Class

    Public Class ExportOptions
    End Class
End Namespace

Namespace CrystalDecisions.ReportSource
    Public Interface ICachedReport
        Function CreateReport() As CrystalReports.Engine.ReportDocument
        Function GetCustomizedCacheKey(request As [Shared].RequestContext) As String
        Property IsCacheable As Boolean
        Property ShareDBLogonInfo As Boolean
        Property CacheTimeOut As TimeSpan
    End Interface

    Public NotInheritable Class CachedReportConstants
        Public Shared ReadOnly DEFAULT_TIMEOUT As TimeSpan = TimeSpan.FromHours(6)
    End Class
End Namespace
