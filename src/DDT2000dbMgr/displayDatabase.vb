' Hosts a tree of diagnostic functions and their ECU targets for one database zone, and lets the
' user switch to a tree of manufacturers and projects. initParameters stores the zone, then
' LoadZoneDefinition picks the project and its addressing file, and DisplayEcus merges that
' addressing data with the ECU list into the tree. The tree's Tag holds the display mode, which
' every mouse and selection handler checks first: -1 while the tree is being rebuilt, 0 for the
' function/ECU list and 1 for the project list. Selecting a node fills the public Current* fields
' and raises EcuChange; a double-click also raises FunctionSelected or EcuSelected. Choosing a
' project stores its code in the user registry, reloads the zone and raises ProjectChanged.
Partial Public Class displayDatabase

    ' vars content definition

    Private mvar_language As String
    ''' <summary>
    ''' Zone given to initParameters; it supplies the root URL, the ECU list URL, the project URLs
    ''' and the custom-folder flag that every loading step reads.
    ''' </summary>
    Private mvar_Zone As SiteParameters.Zone

    ''' <summary>
    ''' Function catalogue keyed by diagnostic address; DisplayEcus adds functions to it that the
    ''' ECU list names but it lacks, so later lookups by address find them.
    ''' </summary>
    Private mvar_addressing As d2kAddressing.EcuFunctions
    Private mvar_projects As d2kprojects
    ''' <summary>
    ''' Project whose code filters the ECU list; "All Projects" is the code of the catch-all entry.
    ''' </summary>
    Private CurrentProject As d2kprojects.Project
    ''' <summary>
    ''' Declared WithEvents so the progress bar handlers below follow whichever list instance is
    ''' assigned; DisplayEcus assigns a new one on every call.
    ''' </summary>
    Private WithEvents mvar_EcuList As d2kEcuList

    ''' <summary>
    ''' Last node a tooltip was built for, so MouseMove only rebuilds the tooltip when the pointer
    ''' enters a different node.
    ''' </summary>
    Private mvar_lastToolTipNode As TreeNode
    ''' <summary>
    ''' User registry key that keeps the selected project code between sessions, under the value
    ''' named by C_REG_SELECTED_PROJECT.
    ''' </summary>
    Private Const C_REG_PROJECT_KEY As String = "SOFTWARE\\VB and VBA Program Settings\\DDT\\Diag\\Scan"
    Private Const C_REG_SELECTED_PROJECT As String = "Project"
    ' data definition when selecting ecu and function
    Public CurrentFunctionName As String
    ''' <summary>
    ''' Set to -1 by the selection handlers when the selected node is not a function or a target.
    ''' </summary>
    Public CurrentFunctionAddress As Integer
    ''' <summary>
    ''' Both CAN identifiers take the addressing entry's values; -1 stands for none, as the tooltip
    ''' code shows.
    ''' </summary>
    Public CurrentFunctionCANtoolId As Integer
    Public CurrentFunctionCANecuId As Integer
    Public CurrentEcuName As String
    ''' <summary>
    ''' Absolute URI of the selected target's file, built from the zone root URL and the target's
    ''' relative href.
    ''' </summary>
    Public CurrentEcuHref As Uri
    Public CurrentEcuDescription As String
    Public CurrentEcuProtocol As String
    Public CurrentEcuDeposit As String
    Public CurrentEcuOfficialization As String

    ''' <summary>
    ''' Read only by DisplayEcus; changing it takes effect at the next rebuild.
    ''' </summary>
    Private mvar_DisplayUnusedFunctions As Boolean
    ' content
    Private RefreshProgressBar As ProgressBar

    ' events definition
    Public Event EcuSelected(ByVal ecuName As String, ByVal ecuHref As Uri, ByVal functionAddr As Long, ByVal functionName As String)
    Public Event ProjectChanged(ByVal prjCode As String, ByVal prjName As String)
    ''' <summary>
    ''' Raised after each selection in list mode, whatever kind of node was picked, so listeners
    ''' re-read the Current* fields.
    ''' </summary>
    Public Event EcuChange()
    Public Event FunctionSelected(ByVal functionAddr As Long, ByVal functionName As String)
    ''' <summary>
    ''' Carries ECU list loading errors that DisplayEcus catches instead of showing them.
    ''' </summary>
    Public Event log(ByVal msg As String)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Drops the references to the zone, the project data and the ECU list when the control is
    ''' disposed.
    ''' </summary>
    Private Sub displayDatabase_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        mvar_Zone = Nothing
        If Not mvar_addressing Is Nothing Then
            mvar_addressing = Nothing
        End If
        If Not mvar_projects Is Nothing Then
            mvar_projects = Nothing
        End If
        If Not CurrentProject Is Nothing Then
            CurrentProject = Nothing
        End If
        If Not mvar_EcuList Is Nothing Then
            mvar_EcuList = Nothing
        End If
        mvar_lastToolTipNode = Nothing
    End Sub

    Public Property projectCode() As String
        Get
            ' Returns an empty string, not Nothing, while no project is loaded.
            Return If(CurrentProject Is Nothing, "", CurrentProject.Code)
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property projectName() As String
        Get
            Return If(CurrentProject Is Nothing, "", CurrentProject.Name)
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public ReadOnly Property projectPicture() As Uri
        Get
            Return If(CurrentProject Is Nothing, Nothing, CurrentProject.PictureUrl)
        End Get
    End Property

    ''' <summary>
    ''' The loaded addressing file's URL wins; before LoadZoneDefinition succeeds, the zone's
    ''' function list URL is the fallback, and Nothing if there is no zone either.
    ''' </summary>
    Public ReadOnly Property projectAddressing() As Uri
        Get
            If Not mvar_addressing Is Nothing Then
                Return mvar_addressing.AddressingUrl
            End If

            If mvar_Zone Is Nothing Then
                Return Nothing
            Else
                Return mvar_Zone.FunctionsListUrl
            End If
        End Get
    End Property

    Public Property DisplayUnusedFunctions() As Boolean
        Get
            Return mvar_DisplayUnusedFunctions
        End Get
        Set(ByVal Value As Boolean)
            mvar_DisplayUnusedFunctions = Value
        End Set
    End Property

    ' Language GET/SET methods
    Public Property Language() As String
        Get
            Return mvar_language
        End Get
        Set(ByVal value As String)
            mvar_language = value
        End Set
    End Property

    ''' <summary>
    ''' Entry point that has to run before the other public methods return results; on any exception
    ''' it shows the message followed by the full exception text.
    ''' </summary>
    Public Sub initParameters(ByVal zone As SiteParameters.Zone)
        Try
            mvar_Zone = zone
            ' When the zone definition fails to load, the tree keeps its previous content.
            If LoadZoneDefinition() Then
                DisplayEcus()
            End If
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.ToString)
        End Try
    End Sub


    ' find an ecu, from its dignostic address and the associated identifications (diag, supp, appl and vers)
    Public Function FindHrefTargetByIdentification(ByVal faddr As Integer, ByVal idDiag As Integer, ByVal idSupp As String, ByVal idAppl As String, ByVal idVers As String, ByRef ExactIdDiag As Integer, ByRef ExactIdSupp As String, ByRef ExactIdAppl As String, ByRef ExactIdVers As String) As Uri
        ' Returns Nothing before initParameters has built an ECU list.
        If mvar_EcuList Is Nothing Then Return Nothing

        Dim xmlNode As Xml.XmlElement

        ' The ExactId arguments are passed ByRef so the caller gets back the identification values
        ' of the matched target.
        xmlNode = mvar_EcuList.FindTargetByIdentification(faddr, idDiag, idSupp, idAppl, idVers, ExactIdDiag, ExactIdSupp, ExactIdAppl, ExactIdVers)
        If xmlNode Is Nothing Then Return Nothing

        Return New Uri(mvar_Zone.rootUrl, mvar_Zone.rootUrl.AbsolutePath + "/" + mvar_EcuList.GetTargetHref(xmlNode))
    End Function

    ' find an ecu, from its dignostic address and the associated identifications (diag, supp, appl and vers)
    Public Function FindExactMatchHrefTargetByIdentification(ByVal faddr As Integer, ByVal idDiag As Integer, ByVal idSupp As String, ByVal idAppl As String, ByVal idVers As String) As Uri
        If mvar_EcuList Is Nothing Then Return Nothing

        Dim xmlNode As Xml.XmlElement

        ' Same URI construction as above, but the list lookup has to match the identification
        ' exactly.
        xmlNode = mvar_EcuList.FindTargetByIdentificationExactMatch(faddr, idDiag, idSupp, idAppl, idVers)
        If xmlNode Is Nothing Then Return Nothing

        Return New Uri(mvar_Zone.rootUrl, mvar_Zone.rootUrl.AbsolutePath + "/" + mvar_EcuList.GetTargetHref(xmlNode))
    End Function
    ' use to refresh eculist file in case of custom folder
    Public Sub refreshCustomFolder()
        ' Does nothing for central zones or before the first DisplayEcus; for a custom folder it
        ' rebuilds the ECU list file from the folder and then redraws the tree.
        If mvar_Zone Is Nothing Then Exit Sub

        If mvar_Zone.Custom Then
            If Not mvar_EcuList Is Nothing Then
                Cursor = Cursors.WaitCursor
                mvar_EcuList.CreateEcuList(mvar_Zone.ecuListUrl)
                ' DisplayEcus replaces mvar_EcuList with a new instance that reads the file just
                ' rebuilt.
                DisplayEcus()
                Cursor = Cursors.Default
            End If
        End If
    End Sub

#Region "EcuList progress bar"

    ''' <summary>
    ''' Lays a progress bar over the Title control, sized to the number of ECUs announced by the
    ''' list refresh.
    ''' </summary>
    Private Sub mvar_EcuList_RefreshStarted(ByVal EcusCount As Integer) Handles mvar_EcuList.RefreshStarted
        RefreshProgressBar = New ProgressBar()
        Title.Controls.Add(RefreshProgressBar)
        RefreshProgressBar.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        RefreshProgressBar.Location = New System.Drawing.Point(Title.Left, Title.Top)
        RefreshProgressBar.Name = "EcuProgressBar"
        RefreshProgressBar.Size = New System.Drawing.Size(Title.Width, 16)
        RefreshProgressBar.TabIndex = 2

        RefreshProgressBar.Minimum = 0
        RefreshProgressBar.Maximum = EcusCount
        RefreshProgressBar.Value = 0

        ' Repaints at once so the bar is visible while the refresh keeps the UI thread busy.
        Refresh()
    End Sub

    ''' <summary>
    ''' Relies on RefreshStarted having created the bar beforehand.
    ''' </summary>
    Private Sub mvar_EcuList_RefreshChanged(ByVal EcusRefreshed As Integer) Handles mvar_EcuList.RefreshChanged
        RefreshProgressBar.Value = EcusRefreshed
        RefreshProgressBar.Refresh()
    End Sub

    ''' <summary>
    ''' Removes the bar from Title and disposes it, so the next refresh creates a fresh one.
    ''' </summary>
    Private Sub mvar_EcuList_RefreshFinished() Handles mvar_EcuList.RefreshFinished
        Title.Controls.Remove(RefreshProgressBar)
        RefreshProgressBar.Dispose()
    End Sub
#End Region

    ' core

    Private Sub displayDatabase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Reads the saved project code, defaulting to "All Projects" when the key or the value is
    ''' missing.
    ''' </summary>
    Private Function GetRegisterProject() As String
        Dim result As String
        Dim k As Microsoft.Win32.RegistryKey
        k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(C_REG_PROJECT_KEY, False)
        If k IsNot Nothing Then
            result = k.GetValue(C_REG_SELECTED_PROJECT, "All Projects")
            k.Close()
        Else
            result = "All Projects"
        End If
        Return result
    End Function

    Private Sub SetRegisterProject(ByVal selectedProjectCode As String)
        Dim k As Microsoft.Win32.RegistryKey
        ' Opens the key writable but does not create it, so nothing is stored when the key is
        ' absent.
        k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(C_REG_PROJECT_KEY, True)
        If k IsNot Nothing Then
            k.SetValue(C_REG_SELECTED_PROJECT, selectedProjectCode)
            k.Close()
        End If
    End Sub

    ''' <summary>
    ''' Chooses the project and the addressing file for the zone and returns False if any step
    ''' throws, leaving fields assigned before the failure in place.
    ''' </summary>
    Private Function LoadZoneDefinition() As Boolean
        Dim Result As Boolean

        Try
            ' A zone without a projects URL has no project list: it uses the default project and
            ' the zone's own function list.
            If mvar_Zone.ProjectsUrl Is Nothing Then
                mvar_addressing = New d2kAddressing.EcuFunctions(mvar_Zone.FunctionsListUrl)

                mvar_projects = New d2kprojects()
                CurrentProject = mvar_projects.DefaultProject
            Else
                mvar_projects = New d2kprojects(mvar_Zone.ProjectsUrl, mvar_Zone.ProjectsListUrl)
                ' Restores the project saved in the registry.
                CurrentProject = mvar_projects.GetProjectByCode(GetRegisterProject)
                ' Addressing source order: the current project's file, then the default project's
                ' file, then the zone's function list.
                If CurrentProject.Addressing Is Nothing Then
                    If mvar_projects.DefaultProject.Addressing Is Nothing Then
                        mvar_addressing = New d2kAddressing.EcuFunctions(mvar_Zone.FunctionsListUrl)
                    Else
                        mvar_addressing = New d2kAddressing.EcuFunctions(mvar_projects.DefaultProject.Addressing)
                    End If
                Else
                    mvar_addressing = New d2kAddressing.EcuFunctions(CurrentProject.Addressing)
                End If
            End If
            Result = True
        Catch ex As Exception
            Result = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Rebuilds the function/ECU tree for the current project and zone between BeginUpdate and
    ''' EndUpdate, so the tree is not redrawn for each added node.
    ''' </summary>
    Private Sub DisplayEcus()
        Cursor = Cursors.WaitCursor
        ToolTipTv.RemoveAll()
        TVecu.BeginUpdate()
        ' Mode -1 makes the mouse and selection handlers ignore events while the nodes are
        ' replaced.
        TVecu.Tag = -1
        TVecu.Nodes.Clear()
        lbPrj.Text = CurrentProject.Code
        ' Custom zones show their local folder path as the title; central zones show the zone
        ' description in the current language.
        If mvar_Zone.Custom Then
            Title.Text = mvar_Zone.rootUrl.LocalPath
            ToolTipTv.SetToolTip(Title, "Using custom database" + vbCrLf + "Local folder path : " + mvar_Zone.rootUrl.LocalPath)
        Else
            Title.Text = mvar_Zone.Description(mvar_language)
            ToolTipTv.SetToolTip(Title, "Using central database" + vbCrLf + mvar_Zone.Description(mvar_language))
        End If

        ' Populate if DisplayUnusedFunctions is True
        If mvar_DisplayUnusedFunctions Then
            Dim fctNode() As TreeNode
            Dim fctNodeIndex As Integer
            Dim fctDescription As String

            ' With unused functions shown, each addressing entry gets a top-level node first, so
            ' functions absent from the ECU list also appear; the array is sized from
            ' Addresses.Count.
            ReDim fctNode(mvar_addressing.Addresses.Count - 1)
            fctNodeIndex = 0
            For Each func As d2kAddressing.EcuFunction In mvar_addressing
                fctDescription = func.Description(mvar_language)
                ' The label is just the name when the description equals it; otherwise, name
                ' "Injection" with description "Engine" gives "Injection - Engine".
                fctNode(fctNodeIndex) = New TreeNode(IIf(fctDescription = func.Name, func.Name, func.Name & " - " & fctDescription))
                With fctNode(fctNodeIndex)
                    .Tag = func
                    ' Image 8 is the function icon; 0 to 7 are target protocols, 9 is a
                    ' manufacturer and 10 a project.
                    .ImageIndex = 8
                    .SelectedImageIndex = 8
                End With
                fctNodeIndex = fctNodeIndex + 1
            Next

            TVecu.Nodes.AddRange(fctNode)
        End If

        Try
            ' The following try/catch covers the eculist loading and parsing.
            ' If thrown, exception is silently skipped to allow the display
            ' of the function's list contained in the addressing file
            Dim fctNode As TreeNode
            Dim targetNode As TreeNode

            ' A new list object on every rebuild; being WithEvents, its refresh events are wired
            ' to the progress bar handlers.
            mvar_EcuList = New d2kEcuList()
            If mvar_Zone.Custom Then
                ' For a custom folder the ECU list file is created when the check fails; a
                ' creation error is only logged and loading carries on.
                If mvar_EcuList.CheckEcuList(mvar_Zone.ecuListUrl) Then
                Else
                    Try
                        mvar_EcuList.CreateEcuList(mvar_Zone.ecuListUrl)
                    Catch ex As Exception
                        RaiseEvent log("Error when creating custom eculist file (" + mvar_Zone.ecuListUrl.ToString + ")" + vbCrLf + ex.Message)
                    End Try
                End If
            End If

            ' The URL is set whatever the zone type; reading the list from it can throw, which the
            ' outer Catch handles.
            mvar_EcuList.EcuListUrl = mvar_Zone.ecuListUrl
                ' An empty code is passed in place of "All Projects" when asking for the functions
                ' of the current project.
                For Each fctXmlNode As Xml.XmlNode In mvar_EcuList.FindFunctionListByProjectCode(IIf(CurrentProject.Code = "All Projects", "", CurrentProject.Code))
                    Dim fctAddress As Integer
                    Dim fctName As String
                    Dim func As d2kAddressing.EcuFunction

                    fctAddress = mvar_EcuList.GetFctAddress(fctXmlNode)
                    func = mvar_addressing.Item(fctAddress)

                    ' When the address is unknown, the function is added to the addressing
                    ' catalogue under the ECU list's name, so the Item lookups in the selection
                    ' handlers succeed for it.
                    If func Is Nothing Then
                        ' function no defined in the addressing file
                        ' propose the define the default name
                        fctName = mvar_EcuList.GetFctName(fctXmlNode)
                        func = mvar_addressing.Add(New d2kAddressing.EcuFunction(fctName, fctAddress))

                        fctNode = New TreeNode(fctName)
                        fctNode.Tag = func
                        fctNode.ImageIndex = 8
                        fctNode.SelectedImageIndex = 8
                        TVecu.Nodes.Add(fctNode)
                    Else
                        ' function is defined, display it in the treeview
                        fctNode = Nothing
                        ' Reuses a top-level node already holding this same function object,
                        ' whether it came from the unused-functions pass or an earlier entry with
                        ' the same address, so each function appears once.
                        For Each x As TreeNode In TVecu.Nodes
                            If x.Tag.GetType().Name = "EcuFunction" Then
                                If (func Is x.Tag) Then
                                    fctNode = x
                                    Exit For
                                End If
                            End If
                        Next
                        If fctNode Is Nothing Then
                            Dim fctDescription As String
                            fctDescription = func.Description(mvar_language)
                            fctNode = New TreeNode(IIf(fctDescription = func.Name, func.Name, func.Name & " - " & fctDescription))
                            fctNode.Tag = func
                            fctNode.ImageIndex = 8
                            fctNode.SelectedImageIndex = 8
                            TVecu.Nodes.Add(fctNode)
                        End If
                    End If

                    ' Every target of the function gets a child node, tagged with its XML element
                    ' so the handlers can query the ECU list for it.
                    For Each t_xmlNode As Xml.XmlNode In mvar_EcuList.FindTargetListFromFunctionByProjectCode(fctXmlNode, IIf(CurrentProject.Code = "All Projects", "", CurrentProject.Code))
                        targetNode = New TreeNode(mvar_EcuList.GetTargetName(t_xmlNode))
                        targetNode.Tag = t_xmlNode

                        Dim eprotocol As String = mvar_EcuList.GetTargetProtocol(t_xmlNode)

                        ' Protocol names map to icons 0 to 6; any other protocol name gets icon 7.
                        If eprotocol = "ISO8" Then
                            targetNode.ImageIndex = 0
                            targetNode.SelectedImageIndex = 0
                        ElseIf eprotocol = "KWP2000 Init 5 Baud Type I" Then
                            targetNode.ImageIndex = 1
                            targetNode.SelectedImageIndex = 1
                        ElseIf eprotocol = "KWP2000 Init 5 Baud Type I and II" Then
                            targetNode.ImageIndex = 2
                            targetNode.SelectedImageIndex = 2
                        ElseIf eprotocol = "KWP2000 FastInit MonoPoint" Then
                            targetNode.ImageIndex = 3
                            targetNode.SelectedImageIndex = 3
                        ElseIf eprotocol = "KWP2000 FastInit MultiPoint" Then
                            targetNode.ImageIndex = 4
                            targetNode.SelectedImageIndex = 4
                        ElseIf eprotocol = "DiagOnCAN" Then
                            targetNode.ImageIndex = 5
                            targetNode.SelectedImageIndex = 5
                        ElseIf eprotocol = "CAN Messaging" Then
                            targetNode.ImageIndex = 6
                            targetNode.SelectedImageIndex = 6
                        Else
                            targetNode.ImageIndex = 7
                            targetNode.SelectedImageIndex = 7
                        End If

                        fctNode.Nodes.Add(targetNode)
                    Next
                Next

                ' Mode 0 is set only after every node is in place, which activates the
                ' function/ECU branches of the handlers.
                TVecu.Tag = 0
                TVecu.EndUpdate()
            Catch ex As Exception
                ' Nodes added before the error stay in the tree.
                RaiseEvent log("Error when loading custom eculist file (" + mvar_Zone.ecuListUrl.ToString + ")" + vbCrLf + ex.Message)
                TVecu.EndUpdate()
            End Try

            Cursor = Cursors.Default
    End Sub

#Region "TreeView handling"
    ''' <summary>
    ''' Builds a tooltip for the node under the pointer, with content chosen by the tree mode and
    ''' the type of the node's Tag.
    ''' </summary>
    Private Sub TVecu_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TVecu.MouseMove
        Dim currentNode As TreeNode

        currentNode = TVecu.GetNodeAt(e.X, e.Y)

        ' No tooltips while the tree is being rebuilt.
        If TVecu.Tag = -1 Then
            Exit Sub
        End If

        ' Still over the same node (or the same empty area), so the tooltip stays as it is.
        If mvar_lastToolTipNode Is currentNode Then
            Exit Sub
        Else
            mvar_lastToolTipNode = currentNode
        End If

        ToolTipTv.RemoveAll()
        ' Off any node, an empty tooltip hides the previous one.
        If currentNode Is Nothing Then
            ' do not display tooltip
            ToolTipTv.SetToolTip(TVecu, "")
            Exit Sub
        End If

        If TVecu.Tag = 0 Then
            If currentNode.Tag.GetType().Name = "EcuFunction" Then
                Dim _currentFunction As d2kAddressing.EcuFunction

                _currentFunction = CType(currentNode.Tag, d2kAddressing.EcuFunction)

                ' Address 122 with no CAN ids gives the description then "Address : 122 $7A"; a
                ' CAN tool id of 2016 adds "Can tool Id 2016 $07E0".
                ToolTipTv.SetToolTip(TVecu, String.Format(CStr("{3}" + vbCrLf + "Address : {0} ${0:X2}" _
                                                    & IIf(_currentFunction.CanToolId = -1, "", vbCrLf + "Can tool Id {1} ${1:X4}") _
                                                    & IIf(_currentFunction.CanEcuId = -1, "", vbCrLf + "Can Ecu Id {2} ${2:X4}")), _
                                                    _currentFunction.Address, _
                                                    _currentFunction.CanToolId, _
                                                    _currentFunction.CanEcuId, _
                                                    _currentFunction.Description(mvar_language)))
            ElseIf currentNode.Tag.GetType().Name = "XmlElement" Then
                Dim _target As Xml.XmlElement

                _target = CType(currentNode.Tag, Xml.XmlElement)
                ToolTipTv.SetToolTip(TVecu, mvar_EcuList.GetTargetDescription(_target))
            End If
        Else
            ' Manufacturer nodes get no tooltip.
            If currentNode.Tag.GetType().Name = "Manufacturer" Then
                Dim _maker As d2kprojects.Manufacturer

                _maker = CType(currentNode.Tag, d2kprojects.Manufacturer)
                Exit Sub
            ElseIf currentNode.Tag.GetType().Name = "Project" Then
                Dim _project As d2kprojects.Project

                _project = CType(currentNode.Tag, d2kprojects.Project)
                ToolTipTv.SetToolTip(TVecu, "Project code = " + _project.Code)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click acts like a selection but also raises FunctionSelected or EcuSelected, and in
    ''' project mode reloads the chosen project.
    ''' </summary>
    Private Sub TVecu_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TVecu.DoubleClick
        If TVecu.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If TVecu.Tag = 0 Then
            ' The function and ECU fields are cleared first so data from the previous selection
            ' does not survive into this one.
            CurrentFunctionName = ""
            CurrentFunctionAddress = -1
            CurrentEcuName = ""
            CurrentEcuHref = Nothing
            CurrentEcuDescription = ""
            CurrentEcuProtocol = ""
            CurrentEcuDeposit = ""
            CurrentEcuOfficialization = ""
            If TVecu.SelectedNode.Tag.GetType().Name = "EcuFunction" Then
                Dim currentFunction As d2kAddressing.EcuFunction
                currentFunction = CType(TVecu.SelectedNode.Tag, d2kAddressing.EcuFunction)

                CurrentFunctionName = currentFunction.Name
                CurrentFunctionAddress = currentFunction.Address

                ' The CAN ids come from the addressing catalogue, looked up by the function's
                ' address.
                If Not mvar_addressing Is Nothing Then
                    Dim f As d2kAddressing.EcuFunction = mvar_addressing.Item(CurrentFunctionAddress)

                    If Not f Is Nothing Then
                        CurrentFunctionCANtoolId = f.CanToolId
                        CurrentFunctionCANecuId = f.CanEcuId
                    End If
                End If

                RaiseEvent FunctionSelected(currentFunction.Address, currentFunction.Name)
            ElseIf TVecu.SelectedNode.Tag.GetType().Name = "XmlElement" Then
                Dim _target As Xml.XmlElement
                Dim _fctNode As Xml.XmlElement

                _target = CType(TVecu.SelectedNode.Tag, Xml.XmlElement)
                ' A target's fields come from its XML element, and the function data from the
                ' function element that contains it.
                _fctNode = mvar_EcuList.GetTargetFctNode(_target)

                CurrentFunctionName = mvar_EcuList.GetFctName(_fctNode)
                CurrentFunctionAddress = mvar_EcuList.GetFctAddress(_fctNode)
                If Not mvar_addressing Is Nothing Then
                    Dim f As d2kAddressing.EcuFunction = mvar_addressing.Item(CurrentFunctionAddress)

                    If Not f Is Nothing Then
                        CurrentFunctionCANtoolId = f.CanToolId
                        CurrentFunctionCANecuId = f.CanEcuId
                    End If
                End If

                CurrentEcuName = mvar_EcuList.GetTargetName(_target)
                ' Same URI construction as FindHrefTargetByIdentification.
                CurrentEcuHref = New Uri(mvar_Zone.rootUrl, mvar_Zone.rootUrl.AbsolutePath + "/" + mvar_EcuList.GetTargetHref(_target))
                CurrentEcuDescription = mvar_EcuList.GetTargetDescription(_target)
                CurrentEcuProtocol = mvar_EcuList.GetTargetProtocol(_target)
                CurrentEcuDeposit = mvar_EcuList.GetTargetUpload(_target)
                CurrentEcuOfficialization = mvar_EcuList.GetTargetOfficialisation(_target)

                RaiseEvent EcuSelected(CurrentEcuName, CurrentEcuHref, CurrentFunctionAddress, CurrentFunctionName)
            End If

            ' Raised after either kind of node, once the fields are filled.
            RaiseEvent EcuChange()
        ElseIf TVecu.SelectedNode.Tag.GetType().Name = "Project" Then
            Dim _project As d2kprojects.Project
            _project = CType(TVecu.SelectedNode.Tag, d2kprojects.Project)

            ' The registry write comes before LoadZoneDefinition, which reads the project code
            ' back from the registry.
            SetRegisterProject(_project.Code)

            LoadZoneDefinition()
            ' DisplayEcus sets the tree back to mode 0, so the project list is replaced by the new
            ' function list.
            DisplayEcus()

            RaiseEvent ProjectChanged(CurrentProject.Code, CurrentProject.Name)
        End If
    End Sub


    ' clicking again on the current project returns to the ecu list
    Private Sub TVecu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TVecu.MouseDown
        ' Handles a click on the node that is already selected, which does not raise AfterSelect.
        Dim currentNode As TreeNode

        currentNode = TVecu.GetNodeAt(e.X, e.Y)

        If TVecu.Tag = -1 Then
            Exit Sub
        End If

        ' Acts only when the clicked node is the one already selected.
        If Not TVecu.SelectedNode Is currentNode Then
            Exit Sub
        End If

        If TVecu.Tag = 1 Then
            If TVecu.SelectedNode.Tag.GetType().Name = "Project" Then
                Dim _project As d2kprojects.Project
                _project = CType(TVecu.SelectedNode.Tag, d2kprojects.Project)

                ' Clicking the current project shows the ECU list again without reloading the
                ' zone.
                If _project Is CurrentProject Then
                    DisplayEcus()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reacts only to selections made by the user, whether by mouse or keyboard.
    ''' </summary>
    Private Sub TVecu_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVecu.AfterSelect
        ' Programmatic selection, such as DisplayProject selecting the current project, arrives as
        ' Unknown and is ignored.
        If e.Action = TreeViewAction.Unknown Then ' when programatically selection, do nothing
            Exit Sub
        End If

        If e.Action = TreeViewAction.Collapse Then ' when programatically collapsing, do nothing
            Exit Sub
        End If

        If e.Action = TreeViewAction.Expand Then ' when programatically expanding, do nothing
            Exit Sub
        End If

        ' Ignored while the tree is being rebuilt.
        If TVecu.Tag = -1 Then
            Exit Sub
        End If

        If TVecu.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If TVecu.Tag = 0 Then
            CurrentFunctionName = ""
            CurrentFunctionAddress = -1
            ' Unlike the double-click path, the CAN ids are also reset to -1 here, so they read -1
            ' unless the addressing lookup finds the function.
            CurrentFunctionCANtoolId = -1
            CurrentFunctionCANecuId = -1
            CurrentEcuName = ""
            CurrentEcuHref = Nothing
            CurrentEcuDescription = ""
            CurrentEcuProtocol = ""
            CurrentEcuDeposit = ""
            CurrentEcuOfficialization = ""

            If TVecu.SelectedNode.Tag.GetType().Name = "EcuFunction" Then
                Dim currentFunction As d2kAddressing.EcuFunction

                currentFunction = CType(TVecu.SelectedNode.Tag, d2kAddressing.EcuFunction)
                CurrentFunctionName = currentFunction.Name
                CurrentFunctionAddress = currentFunction.Address

                If Not mvar_addressing Is Nothing Then
                    Dim f As d2kAddressing.EcuFunction = mvar_addressing.Item(CurrentFunctionAddress)

                    If Not f Is Nothing Then
                        CurrentFunctionCANtoolId = f.CanToolId
                        CurrentFunctionCANecuId = f.CanEcuId
                    End If
                End If
            ElseIf TVecu.SelectedNode.Tag.GetType().Name = "XmlElement" Then
                Dim _target As Xml.XmlElement
                Dim _fctNode As Xml.XmlElement

                _target = CType(TVecu.SelectedNode.Tag, Xml.XmlElement)
                _fctNode = mvar_EcuList.GetTargetFctNode(_target)

                CurrentFunctionName = mvar_EcuList.GetFctName(_fctNode)
                CurrentFunctionAddress = mvar_EcuList.GetFctAddress(_fctNode)

                If Not mvar_addressing Is Nothing Then
                    Dim f As d2kAddressing.EcuFunction = mvar_addressing.Item(CurrentFunctionAddress)

                    If Not f Is Nothing Then
                        CurrentFunctionCANtoolId = f.CanToolId
                        CurrentFunctionCANecuId = f.CanEcuId
                    End If
                End If

                CurrentEcuName = mvar_EcuList.GetTargetName(_target)
                CurrentEcuHref = New Uri(mvar_Zone.rootUrl, mvar_Zone.rootUrl.AbsolutePath + "/" + mvar_EcuList.GetTargetHref(_target))
                CurrentEcuDescription = mvar_EcuList.GetTargetDescription(_target)
                CurrentEcuProtocol = mvar_EcuList.GetTargetProtocol(_target)
                CurrentEcuDeposit = mvar_EcuList.GetTargetUpload(_target)
                CurrentEcuOfficialization = mvar_EcuList.GetTargetOfficialisation(_target)
            End If

            ' Only EcuChange is raised on a single selection; FunctionSelected and EcuSelected
            ' need a double-click.
            RaiseEvent EcuChange()

        ElseIf TVecu.Tag = 1 Then
            If TVecu.SelectedNode.Tag.GetType().Name = "Project" Then
                Dim _project As d2kprojects.Project
                _project = CType(TVecu.SelectedNode.Tag, d2kprojects.Project)

                ' Same reload sequence as the double-click handler: store the code, load the zone,
                ' rebuild the list, notify.
                SetRegisterProject(_project.Code)

                LoadZoneDefinition()
                DisplayEcus()

                RaiseEvent ProjectChanged(CurrentProject.Code, CurrentProject.Name)
            End If

        End If
    End Sub

#End Region

    Private Sub lbPrj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbPrj.Click
        DisplayProject()
    End Sub

    Private Sub btPrj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrj.Click
        DisplayProject()
    End Sub

    ''' <summary>
    ''' Replaces the tree with the project list, shown by both the project label and the project
    ''' button.
    ''' </summary>
    Private Sub DisplayProject()
        ' Zones without a projects URL have no project list to show.
        If mvar_Zone.ProjectsUrl Is Nothing Then
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        ToolTipTv.RemoveAll()

        Dim PrjNode As TreeNode = Nothing
        With TVecu
            .BeginUpdate()
            ' Mode -1 while rebuilding, so selection and tooltip handlers stay inactive.
            .Tag = -1
            .Nodes.Clear()

            ' add all projects : manufacturer + project
            Dim AllPrjNode As TreeNode
            ' The catch-all entry holds the default project and sits at the top level above the
            ' manufacturers.
            AllPrjNode = New TreeNode("All Projects")
            AllPrjNode.Tag = mvar_projects.DefaultProject
            AllPrjNode.ImageIndex = 10
            AllPrjNode.SelectedImageIndex = 10
            .Nodes.Add(AllPrjNode)
            ' PrjNode remembers the node of the current project so it can be selected after the
            ' build.
            If CurrentProject.Code = "All Projects" Then
                PrjNode = AllPrjNode
            End If
            ' One expanded node per manufacturer, with its projects as children.
            For Each _maker As d2kprojects.Manufacturer In mvar_projects
                Dim _makerNode As TreeNode

                _makerNode = New TreeNode(_maker.Name)
                With _makerNode
                    .Tag = _maker
                    .ImageIndex = 9
                    .SelectedImageIndex = 9

                    Dim _prjNode As TreeNode
                    For Each _project As d2kprojects.Project In _maker
                        _prjNode = New TreeNode(_project.Name)
                        _prjNode.Tag = _project
                        _prjNode.ImageIndex = 10
                        _prjNode.SelectedImageIndex = 10
                        _makerNode.Nodes.Add(_prjNode)
                        If CurrentProject.Code = _project.Code Then
                            PrjNode = _prjNode
                        End If
                    Next
                    .Expand()
                End With
                .Nodes.Add(_makerNode)
            Next
            .EndUpdate()

            ' This selection is programmatic, so AfterSelect ignores it and the project is not
            ' reloaded.
            If Not PrjNode Is Nothing Then
                .SelectedNode = PrjNode
            End If
            .Focus()
            .Refresh()
            ' Project mode is set last, after the tree is complete and the current project is
            ' selected.
            .Tag = 1
        End With

        Cursor = Cursors.Default
    End Sub

End Class
