''' <summary>
''' Wraps one MicroStation COM session for batch work on DGN files. StartOrAttach or
''' StartMicroStation must run first, because every other method reads m_oMicroStation.
''' m_oDesignFile is filled by OpenDesignFile, by SetActiveDoc, or by StartMicroStation when it is
''' given a name, and it must be set before the model, view and fence methods run. Some of those
''' methods read the application's ActiveModelReference or ActiveDesignFile instead, and that may
''' not be the file held in m_oDesignFile. Keyins go through SendCommand into MicroStation's input
''' queue, and the print routines build on it.
''' </summary>
Public Class clsMicroStation

#Region "Members"
    ''' <summary>
    ''' The application object that every method reads. WithEvents lets this class attach handlers
    ''' to the application's events.
    ''' </summary>
    Protected WithEvents m_oMicroStation As MicroStationDGN.Application
    ''' <summary>
    ''' The design file used by EnumerateModels, ActivateModel, Get_ActiveView_Index and FencePrint.
    ''' CloseActiveDesignFile does not clear it, so it can still hold a file that has been closed.
    ''' </summary>
    Protected m_oDesignFile As MicroStationDGN.DesignFile
#End Region

#Region "functions"
    '--------------------------------------------------------------------------------------------------------------
    ' this function returns the number of running processes with the given name
    '----------------------------------------------------------------------------------------------------------------
    Public Function IsProcessRunning(ByVal sProcessName As String) As Integer
        'Here the given process name is checked
        Dim vProcessRunning() As System.Diagnostics.Process
        vProcessRunning = System.Diagnostics.Process.GetProcessesByName(sProcessName)
        ' GetProcessesByName returns an empty array when nothing matches, and UBound of that is
        ' -1, so the result is 0. With two matching processes UBound is 1 and the result is 2.
        IsProcessRunning = UBound(vProcessRunning) + 1

    End Function

    'Purpose: Starts a new MicroStation instance or attaches to the most recently used one
    Public Function StartOrAttach(Optional ByVal designFileName As String = "") As Boolean
        Try
            Try
                ' Creates the application through COM. If the first attempt throws, the inner
                ' Catch makes the same call once more; a second failure falls to the outer Catch.
                m_oMicroStation = New MicroStationDGN.ApplicationClass
            Catch ex As Exception
                'Start microstation if another version is active 
                m_oMicroStation = New MicroStationDGN.ApplicationClass

            End Try

            If Not designFileName = "" Then
                ' The opened file is not stored in m_oDesignFile here, so call SetActiveDoc before
                ' using methods that read that field.
                m_oMicroStation.OpenDesignFile(designFileName)
            End If
            Return True
        Catch ex As Exception
            ' Any failure, whether starting the application or opening the file, returns False and
            ' shows no message.
            Return False
        End Try

    End Function

    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Attach to MicroStation, open a file and make this the active design file
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub StartMicroStation(ByVal designFileName As String)
        Dim appconn As MicroStationDGN.ApplicationObjectConnector
        ' The connector hands back a running application. There is no Try here, so a failure
        ' reaches the caller as an exception.
        appconn = New MicroStationDGN.ApplicationObjectConnectorClass

        Me.m_oMicroStation = appconn.Application
        Me.m_oMicroStation.Visible = True
        ' An empty name skips the open and leaves m_oDesignFile as it was.
        If Not designFileName = "" Then
            m_oDesignFile = m_oMicroStation.OpenDesignFile(designFileName)
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Open a file and make this the active design file
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Function OpenDesignFile(ByVal designFileName As String, Optional ByVal bReadOnly As Boolean = True) As Boolean
        Try
            ' bReadOnly defaults to True, so a caller must pass False to get a writable file.
            m_oDesignFile = m_oMicroStation.OpenDesignFile(designFileName, bReadOnly, 0)
            ' Touches the returned object inside the Try. If the open returned Nothing, this
            ' throws and the method returns False instead of leaving a null field for later calls.
            Dim j As Integer = Me.m_oDesignFile.Views.Count
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Close the active file
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Function CloseActiveDesignFile() As Boolean
        Try
            ' Closes whatever file the application has active, which need not be the one held in
            ' m_oDesignFile.
            m_oMicroStation.ActiveDesignFile.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Allows us to set the active DesignFile object
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Function SetActiveDoc() As Boolean
        Try
            ' Checks HasActiveDesignFile first, so ActiveDesignFile is only read when a file is
            ' open.
            If m_oMicroStation.HasActiveDesignFile Then
                Me.m_oDesignFile = Me.m_oMicroStation.ActiveDesignFile
            Else
                ' A modal box that waits for a user, even during a batch run.
                MsgBox("No design file is active!")
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Reached, for example, when m_oMicroStation was never set.
            Return False
        End Try
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Exit MicroStation
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub ExitMicroStation()
        ' Exit is sent as an ordinary keyin. m_oMicroStation still holds the object afterwards.
        SendCommand("exit")
    End Sub

    Private Shared Sub OnDesignClose(ByVal designName As String)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Send the command to MicroStation for processing
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SendCommand(ByRef sCommand As String)
        ' The keyin is queued on the application's CadInputQueue. This needs m_oMicroStation to be
        ' set.
        Me.m_oMicroStation.CadInputQueue.SendCommand(sCommand, False)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Get a list of models
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Function EnumerateModels(ByVal oModelType As MicroStationDGN.MsdModelType, ByVal bAllModels As Boolean) As DataTable
        Dim i As Integer
        ' Each row holds one ModelReference object in a single typed column. A file with no models
        ' gives a table with the column and no rows.
        EnumerateModels = New DataTable()
        EnumerateModels.Columns.Add("ModelReference", GetType(MicroStationDGN.ModelReference))
        ' The Models collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To Me.m_oDesignFile.Models.Count
            ' When bAllModels is True, oModelType is ignored. Otherwise only models whose Type
            ' equals it are added.
            If bAllModels Then
                EnumerateModels.Rows.Add(Me.m_oDesignFile.Models.Item(i))
            Else
                If oModelType = Me.m_oDesignFile.Models.Item(i).Type Then
                    EnumerateModels.Rows.Add(Me.m_oDesignFile.Models.Item(i))
                End If
            End If
        Next i
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Get the active model
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Function GetActiveModel() As DataTable
        GetActiveModel = New DataTable()
        GetActiveModel.Columns.Add("ModelReference", GetType(MicroStationDGN.ModelReference))
        ' Always exactly one row: the application's active model, not a model looked up in
        ' m_oDesignFile.
        GetActiveModel.Rows.Add(Me.m_oMicroStation.ActiveModelReference)
        Return GetActiveModel
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Activate a model
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub ActivateModel(ByVal oSearchedModel As MicroStationDGN.ModelReference)
        Dim oModelRef As MicroStationDGN.ModelReference

        For Each oModelRef In Me.m_oDesignFile.Models
            ' Is compares object identity, so a ModelReference from another file or collection
            ' never matches, and then nothing is activated.
            If oModelRef Is oSearchedModel Then
                ' Activates by looking the name up again in the same collection.
                Me.m_oDesignFile.Models.Item(oModelRef.Name).Activate()
                Exit For
            End If
        Next

    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Sets the caption of a new MicroStation instance
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SetNewInstanceCaption()
        Dim ms As MicroStationDGN.Application

        ' The caption goes on a new application object held only in this local variable, not on
        ' m_oMicroStation.
        ms = New MicroStationDGN.ApplicationClass
        ms.Caption = " Caption set by .NET"
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Returns the index of the last view
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Function Get_LastView_Index() As Integer
        Dim oView As MicroStationDGN.View

        ' Reads the view from the application's command state rather than from m_oDesignFile.
        oView = Me.m_oMicroStation.CommandState.LastView

        Return oView.Index

    End Function

    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Enumerate the views to see which one is selected
    ' Returns 0 if no view is selected.
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Function Get_ActiveView_Index() As Integer
        Dim i As Integer

        ' Checks views 1 through 8 in order and returns the index of the first selected one.
        For i = 1 To 8
            If (Me.m_oDesignFile.Views.Item(i).IsSelected = True) Then
                Return Me.m_oDesignFile.Views.Item(i).Index
            End If
        Next i

        Return 0
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' Extract text of a drawing
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub ExtractText()
        Dim oElementScanCriteria As MicroStationDGN.ElementScanCriteria
        Dim oElements As MicroStationDGN.ElementEnumerator

        Try
            oElementScanCriteria = New MicroStationDGN.ElementScanCriteria
            ' Clears every element type and then includes only text, so the scan returns text
            ' elements alone.
            oElementScanCriteria.ExcludeAllTypes()
            oElementScanCriteria.IncludeType(MicroStationDGN.MsdElementType.msdElementTypeText)
            ' Scans the application's active model, which may differ from m_oDesignFile.
            oElements = Me.m_oMicroStation.ActiveModelReference.Scan(oElementScanCriteria)

            While oElements.MoveNext
                Dim oText As MicroStationDGN.TextElement
                ' Assigning Current to a TextElement variable is safe because the criteria allow
                ' only text elements.
                oText = oElements.Current
            End While
        Catch ex As Exception
            ' Any COM or cast error is shown in a message box and not rethrown.
            MsgBox(ex.ToString)
        End Try


    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' activate print
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub ActivatePrint()
        ' The keyins are queued in this order, and the preview refresh comes last, after the fit
        ' and update settings. Only the FULLSHEET keyin is sent with True as its second argument.
        Me.m_oMicroStation.CadInputQueue.SendCommand("PRINT SYNCTOVIEW")
        Me.m_oMicroStation.CadInputQueue.SendCommand("PRINT FULLSHEET on", True)
        Me.m_oMicroStation.CadInputQueue.SendCommand("MS_PLT_MAX_ON_NEW_AREA 1")
        Me.m_oMicroStation.CadInputQueue.SendCommand("update from view")
        Me.m_oMicroStation.CadInputQueue.SendCommand("MS_PLT_AUTO_FIT_VIEW; ")
        Me.m_oMicroStation.CadInputQueue.SendCommand("PLOT PREVIEW REFRESH")

    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------
    ' the fence test for the plot command
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub FencePrint()

        ' Type 1 and type 0 follow the trailing comments. The first three branches are empty, and
        ' passing through any of them falls to the print commands. Because And evaluates both
        ' sides, GetSheetDefinition is also called in the third test for models that are not type
        ' 1.
        If Me.m_oDesignFile.Fence.IsDefined And Me.m_oMicroStation.ActiveModelReference.Type = 1 Then ' msdModelTypeDrawing 'D-Modell
        ElseIf Me.m_oDesignFile.Fence.IsDefined And Me.m_oMicroStation.ActiveModelReference.Type = 0 Then ' msdModelTypeNormal  'E-Modell
            ' This model can be printed when no sheet model is defined
        ElseIf Me.m_oMicroStation.ActiveModelReference.Type = 1 And Me.m_oMicroStation.ActiveModelReference.GetSheetDefinition.IsEnabled Then
            ' Model is active drawing model with sheet model defined
        Else
            ' Only a normal model without a fence, or a drawing model without an enabled sheet,
            ' gets a message and is not printed. All other cases pass silently.
            If Me.m_oDesignFile.Fence.IsDefined = False And Me.m_oMicroStation.ActiveModelReference.Type = 0 Then
                ' Model is a checkmodel without visible sheet model
                ' Check if a fence is set
                MsgBox("Please Place a Fence Before Printing - 1")
                ' Example: a type 0 model with no fence gets message 1 and returns here before any
                ' print keyin is sent.
                Exit Sub
            Else
                ' Example: a type 1 model whose sheet definition is disabled and which has no
                ' fence gets message 2 and returns. A type 1 model with an enabled sheet was
                ' caught by the third branch above and prints.
                If Me.m_oMicroStation.ActiveModelReference.Type = 1 And Me.m_oMicroStation.ActiveModelReference.GetSheetDefinition.IsEnabled = False Then
                    ' Model is a drawing model w/o sheet model
                    ' Check if a fence is set
                    MsgBox("Please Place a Fence Before Printing - 2")
                    Exit Sub
                End If
            End If
        End If

        ' Printed only once the checks above pass.
        SendCommand("print colormode color;print pentable attach STD.tbl;print units mm;print boundary sheet")
        ' Each string holds several keyins separated by semicolons. The settings string is sent
        ' first, so colour mode, pen table, units and boundary are set before the maximize and
        ' execute keyins.
        SendCommand("print maximize;print execute")


    End Sub

    Public Sub UseActiveApplication()

    End Sub

    Private Sub fich_dgn(ByVal i As Integer)

    End Sub
#End Region

End Class
