' Stand-in for MicroStation's automation library (MicroStationDGN), for machines without
' MicroStation. It is not MicroStation: it reads, draws, converts and prints nothing. It keeps the
' one running session's active design file in a small file in the temp folder, which the ustation
' stand-in program shares, and writes every key-in to standard output as "keyin: <text>".
Imports System.IO

Public Enum MsdModelType
    msdModelTypeNormal = 0
    msdModelTypeDrawing = 1
    msdModelTypeSheet = 2
End Enum

Public Enum MsdElementType
    msdElementTypeText = 17
End Enum

''' <summary>
''' Every Application object sees the same session: the active design file is the path held in
''' the session file, and each path has one DesignFile object for the whole process.
''' </summary>
Public Class Application
    Private Shared ReadOnly m_oOpenFiles As New Dictionary(Of String, DesignFile)
    Private m_oCadInputQueue As New CadInputQueue
    Private m_oCommandState As New CommandState(Me)

    Public Property Visible As Boolean = True
    Public Property Caption As String = "MicroStation"

    Public Shared ReadOnly Property SessionFile As String
        Get
            Return Path.Combine(Path.GetTempPath(), "ustation.active")
        End Get
    End Property

    ''' <summary>
    ''' Fails for a file that does not exist, otherwise makes the file the active design file.
    ''' </summary>
    Public Function OpenDesignFile(ByVal DesignFileName As String, Optional ByVal [ReadOnly] As Boolean = False, Optional ByVal V7Action As Integer = 0) As DesignFile
        If Not File.Exists(DesignFileName) Then
            Throw New FileNotFoundException("Design file not found: " & DesignFileName, DesignFileName)
        End If
        File.WriteAllText(SessionFile, DesignFileName)
        Return ActiveDesignFile
    End Function

    Public ReadOnly Property HasActiveDesignFile As Boolean
        Get
            Return ActiveDesignFile IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ActiveDesignFile As DesignFile
        Get
            Dim sFullName As String = ""
            If File.Exists(SessionFile) Then sFullName = File.ReadAllText(SessionFile).Trim
            If sFullName = "" Then Return Nothing
            SyncLock m_oOpenFiles
                If Not m_oOpenFiles.ContainsKey(sFullName) Then m_oOpenFiles(sFullName) = New DesignFile(sFullName)
                Return m_oOpenFiles(sFullName)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property ActiveModelReference As ModelReference
        Get
            Return ActiveDesignFile.ActiveModel
        End Get
    End Property

    Public ReadOnly Property CadInputQueue As CadInputQueue
        Get
            Return m_oCadInputQueue
        End Get
    End Property

    Public ReadOnly Property CommandState As CommandState
        Get
            Return m_oCommandState
        End Get
    End Property
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class ApplicationObjectConnector
    Public ReadOnly Property Application As Application = New ApplicationClass
End Class

Public Class ApplicationObjectConnectorClass
    Inherits ApplicationObjectConnector
End Class

Public Class CadInputQueue
    Public Sub SendCommand(ByVal Command As String, Optional ByVal Literal As Boolean = False)
        Console.WriteLine("keyin: " & Command)
    End Sub
End Class

Public Class CommandState
    Private m_oApplication As Application

    Public Sub New(ByVal oApplication As Application)
        m_oApplication = oApplication
    End Sub

    Public ReadOnly Property LastView As View
        Get
            Return m_oApplication.ActiveDesignFile.Views(1)
        End Get
    End Property
End Class

''' <summary>
''' One design model named "Default" and views 1 to 8, view 1 selected.
''' </summary>
Public Class DesignFile
    Public ReadOnly Property FullName As String
    Public ReadOnly Property Models As New ModelReferences
    Public ReadOnly Property Views As New Views
    Public ReadOnly Property Fence As New Fence
    Friend Property ActiveModel As ModelReference

    Public Sub New(ByVal sFullName As String)
        FullName = sFullName
        Models.Add(New ModelReference(Me, "Default", MsdModelType.msdModelTypeNormal))
        ActiveModel = Models(1)
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(FullName)
        End Get
    End Property

    Public Sub Close()
        If File.Exists(Application.SessionFile) AndAlso File.ReadAllText(Application.SessionFile).Trim = FullName Then
            File.Delete(Application.SessionFile)
        End If
    End Sub
End Class

Public Class ModelReferences
    Implements IEnumerable

    Private ReadOnly m_oModels As New List(Of ModelReference)

    Friend Sub Add(ByVal oModel As ModelReference)
        m_oModels.Add(oModel)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_oModels.Count
        End Get
    End Property

    ''' <summary>
    ''' A number counts from 1; any other value is a model name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As ModelReference
        Get
            If TypeOf Index Is String Then Return m_oModels.Find(Function(oModel) oModel.Name = CStr(Index))
            Return m_oModels(CInt(Index) - 1)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_oModels.GetEnumerator()
    End Function
End Class

Public Class ModelReference
    Private m_oDesignFile As DesignFile

    Public ReadOnly Property Name As String
    Public ReadOnly Property Type As MsdModelType

    Public Sub New(ByVal oDesignFile As DesignFile, ByVal sName As String, ByVal iType As MsdModelType)
        m_oDesignFile = oDesignFile
        Name = sName
        Type = iType
    End Sub

    Public Sub Activate()
        m_oDesignFile.ActiveModel = Me
    End Sub

    Public Function Scan(ByVal Criteria As ElementScanCriteria) As ElementEnumerator
        Return New ElementEnumerator
    End Function

    Public Function GetSheetDefinition() As SheetDefinition
        Return New SheetDefinition
    End Function
End Class

Public Class Views
    Private m_oViews As New List(Of View)

    Public Sub New()
        For i As Integer = 1 To 8
            m_oViews.Add(New View(i, i = 1))
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_oViews.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As View
        Get
            Return m_oViews(Index - 1)
        End Get
    End Property
End Class

Public Class View
    Public ReadOnly Property Index As Integer
    Public ReadOnly Property IsSelected As Boolean

    Public Sub New(ByVal iIndex As Integer, ByVal bIsSelected As Boolean)
        Index = iIndex
        IsSelected = bIsSelected
    End Sub
End Class

Public Class Fence
    Public ReadOnly Property IsDefined As Boolean = False
End Class

Public Class SheetDefinition
    Public ReadOnly Property IsEnabled As Boolean = False
End Class

Public Class ElementScanCriteria
    Public Sub ExcludeAllTypes()
    End Sub

    Public Sub IncludeType(ByVal iType As MsdElementType)
    End Sub
End Class

''' <summary>
''' The stand-in reads no elements, so a scan finds none.
''' </summary>
Public Class ElementEnumerator
    Public Function MoveNext() As Boolean
        Return False
    End Function

    Public ReadOnly Property Current As Object = Nothing
End Class

Public Class TextElement
End Class
