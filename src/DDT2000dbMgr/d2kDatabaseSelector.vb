' Lets the user choose which diagnostic database to browse (a central one found through a main
' site's parameters file, an optional remote one, or a local folder) and shows the chosen zone
' list in a tab control, with one hosted displayDatabase view for the selected zone. The host
' calls InitParameters first: it records the main URL, parameters file name, site key and remote
' URL, loads the central database, and falls back to the custom folder when that load fails.
' Toolbar and menu handlers then switch between sources and rebuild the tabs through
' DisplayFullDatabase and DisplayDatabaseZone. The custom folder path and the switch state are
' kept under one HKEY_CURRENT_USER key. Every event from the hosted view is raised again
' unchanged, so the host listens to this control only.
Option Strict On
Option Explicit On 

Imports System.Xml
Imports Microsoft.Win32

Public Class d2kDatabaseSelector
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' All stored values live under this one key, which is opened and never created: when it is
    ''' absent, reads return their defaults and writes store nothing, without error.
    ''' </summary>
    Private Const C_REG_LOCALFOLDER_KEY_ROOT As String = "SOFTWARE\\VB and VBA Program Settings\\DDT\\Diag\\Scan"
    Private Const C_REG_LOCALFOLDER_PATH As String = "LocalFolder"
    Private Const C_REG_LOCALFOLDER_SELECTED As String = "LocalSelected"
    Private Const C_REG_LASTZONE As String = "LastZone"

    ''' <summary>
    ''' The events below carry the same arguments as the hosted displayDatabase events and are
    ''' raised only by the forwarding handlers at the end of the class.
    ''' </summary>
    Public Event EcuSelected(ByVal ecuName As String, ByVal ecuHref As System.Uri, ByVal functionAddr As Long, ByVal functionName As String)
    Public Event ProjectChanged(ByVal prjCode As String, ByVal prjName As String)
    Public Event log(ByVal msg As String)
    Public Event FunctionSelected(ByVal functionAddr As Long, ByVal functionName As String)
    Public Event EcuChange()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ' Registry key ##
    Private Function GetRegisterLocalFolder() As String
        ' Returns the saved custom folder path, or "" when the key or the value is missing. Using
        ' also accepts a key that is Nothing, so the key is closed on every path.
        Dim registryKey As RegistryKey

        registryKey = Registry.CurrentUser.OpenSubKey(C_REG_LOCALFOLDER_KEY_ROOT, False)

        Using registryKey
            If Not (registryKey Is Nothing) Then
                Return CStr(registryKey.GetValue(C_REG_LOCALFOLDER_PATH, ""))
            End If
        End Using
        Return ""
    End Function


    ''' <summary>
    ''' OpenSubKey with write access can throw when the user lacks rights; SelectLocalFolder catches
    ''' that case and logs it.
    ''' </summary>
    Private Sub SetRegisterLocalFolder(ByVal LocalFolder As String)
        Dim registryKey As RegistryKey
        registryKey = Registry.CurrentUser.OpenSubKey(C_REG_LOCALFOLDER_KEY_ROOT, True)

        If Not (registryKey Is Nothing) Then
            registryKey.SetValue(C_REG_LOCALFOLDER_PATH, LocalFolder)
            registryKey.Close()
        End If
    End Sub

    ' Registry key ##
    Private Function GetRegisterLocalFolderSelected() As Boolean
        Dim registryKey As RegistryKey

        registryKey = Registry.CurrentUser.OpenSubKey(C_REG_LOCALFOLDER_KEY_ROOT, False)

        Using registryKey
            If Not (registryKey Is Nothing) Then
                ' The flag is stored as text, "-1" or "0", as written by the setter below. Any
                ' text other than "0" reads as True, and a missing value defaults to "0", which
                ' reads as False.
                Return CBool(IIf(CStr(registryKey.GetValue(C_REG_LOCALFOLDER_SELECTED, "0")) = "0", False, True))
            End If
        End Using
        Return False
    End Function

    Private Sub SetRegisterLocalFolderSelected(ByVal LocalSelected As Boolean)
        Dim registryKey As RegistryKey
        registryKey = Registry.CurrentUser.OpenSubKey(C_REG_LOCALFOLDER_KEY_ROOT, True)

        If Not (registryKey Is Nothing) Then
            ' The value is written as a string following the VB convention that True is -1, so the
            ' reader above compares text rather than numbers.
            registryKey.SetValue(C_REG_LOCALFOLDER_SELECTED, IIf(LocalSelected, "-1", "0"))
            registryKey.Close()
        End If
    End Sub

    ' Registry key ##
    Private Function GetRegisterLastZone() As String
        Dim registryKey As RegistryKey

        registryKey = Registry.CurrentUser.OpenSubKey(C_REG_LOCALFOLDER_KEY_ROOT, False)

        Using registryKey
            If Not (registryKey Is Nothing) Then
                Return CStr(registryKey.GetValue(C_REG_LASTZONE, ""))
            End If
        End Using
        Return ""
    End Function
    Private Sub SetRegisterLastZone(ByVal LastZone As String)
        Dim registryKey As RegistryKey
        registryKey = Registry.CurrentUser.OpenSubKey(C_REG_LOCALFOLDER_KEY_ROOT, True)

        If Not (registryKey Is Nothing) Then
            registryKey.SetValue(C_REG_LASTZONE, LastZone)
            registryKey.Close()
        End If
    End Sub


    ''' <summary>
    ''' Set by LoadCentralDatabase before anything else can fail. The custom zone also uses it to
    ''' build its functions list address.
    ''' </summary>
    Private MainSiteUrl As System.Uri           ' main site URL
    Private RemoteUrl As System.Uri             ' remote db URL if exist
    Private ParametersFileName As String        ' Name of parameter file in site
    ''' <summary>
    ''' When this is empty, the central zone list is keyed by MainSiteUrl; otherwise it is keyed by
    ''' this key, both at first load and in OpenLocalDatabase.
    ''' </summary>
    Private SiteKeyName As String               ' Site Key Name used to access to centrai database zones list

    ' Central DB
    Private centralDatabaseUrl As System.Uri
    ''' <summary>
    ''' Parameters read from the main site, used only to find the URL of the "DDT2000Data" database.
    ''' </summary>
    Private MainSiteParameter As SiteParameters
    ''' <summary>
    ''' Nothing after a failed central load, which the switch button checks before it will leave the
    ''' custom view. OpenRemoteDatabase also stores the remote parameters here, so this field holds
    ''' whichever of the central or remote sources was opened last.
    ''' </summary>
    Private CentralDatabaseSiteParameter As SiteParameters
    Private CentralTabZones As SiteParameters.Zones

    ' Custom db
    Private customDatabaseUrl As System.Uri     ' url pointing to the home site folder
    ''' <summary>
    ''' Built in memory by OpenCustomDatabase rather than read from a parameters file.
    ''' </summary>
    Private CustomDatabaseSiteParameter As SiteParameters
    Private CustomTabZones As SiteParameters.Zones

    ' current db
    Private currentDatabaseParameters As SiteParameters
    Private CurrentTabZone As SiteParameters.Zone


    ''' <summary>
    ''' Starts at "en". It is copied into zone captions, the custom parameters and each new
    ''' displayDatabase.
    ''' </summary>
    Private mvar_language As String = "en"      ' local copy
    Private mvar_DisplayUnusedFunctions As Boolean  ' local copy

    ''' <summary>
    ''' Restores the custom folder saved in a previous session. An unreadable key or a path that
    ''' System.Uri rejects leaves customDatabaseUrl as Nothing, so opening the custom database later
    ''' prompts for a folder.
    ''' </summary>
    Private Sub d2kDatabaseSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' registry check
        Try
            Dim v As String

            v = GetRegisterLocalFolder()

            If v <> "" Then
                customDatabaseUrl = New System.Uri(v)
            Else
                customDatabaseUrl = Nothing
            End If

        Catch ex As Exception
            customDatabaseUrl = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Order matters: the remote URL is parsed first, then the central load runs (falling back to
    ''' the custom folder), and only then is the remote button shown or hidden from the result.
    ''' </summary>
    Public Sub InitParameters(ByVal href As String, Optional ByVal parametersFile As String = "parameters.xml", _
        Optional ByVal SiteKey As String = "", Optional ByVal RemoteHref As String = "")

        ' Kept so that OpenLocalDatabase can later rebuild the zone list with the same key.
        SiteKeyName = SiteKey             ' used to reload zone list

        ParametersFileName = parametersFile
        RemoteUrl = Nothing

        ' check if site is remotedatabase
        If Len(RemoteHref) > 0 Then
            ' check if remote db is already in use
            If LCase(href) <> LCase(RemoteHref) Then
                ' try to open the remote db
                Try
                    RemoteUrl = New Uri(RemoteHref)
                Catch ex As Exception

                End Try
            End If
        End If

        ' open central base
        If LoadCentralDatabase(href, parametersFile, SiteKey) Then
            ' ok --> Display db zones 
            currentDatabaseParameters = CentralDatabaseSiteParameter
            ' The first display always asks for the zone named "Central".
            DisplayFullDatabase(CentralTabZones, "Central")
        Else
            ' central base not run, try with custom db
            If Not OpenCustomDatabase() Then
            End If
        End If

        ' set visibility of remote botton only if remote db exist
        If (RemoteUrl Is Nothing) = False Then
            tbRemoteDb.Visible = True

            tbRemoteDb.Enabled = True
            ' The image index follows the pressed state, with 3 for the remote source and 4 for
            ' the local copy, the same indexes the toolbar handler uses.
            If tbRemoteDb.Pushed Then
                tbRemoteDb.ImageIndex = 3
            Else
                tbRemoteDb.ImageIndex = 4
            End If

        Else
            tbRemoteDb.Visible = False
            tbRemoteDb.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Reloads the central database from the URL found by the last LoadCentralDatabase, choosing
    ''' the zone key the same way that load did. On any failure, or when no central URL is known, it
    ''' shows the custom folder instead and returns False.
    ''' </summary>
    Private Function OpenLocalDatabase() As Boolean
        '
        If Not (centralDatabaseUrl Is Nothing) Then
            ' ok --> Display db zones 
            Try
                CentralDatabaseSiteParameter = New SiteParameters(centralDatabaseUrl, ParametersFileName)
                If SiteKeyName = "" Then
                    CentralTabZones = CentralDatabaseSiteParameter.GetZoneList("DDT2000Data", MainSiteUrl)
                Else
                    CentralTabZones = CentralDatabaseSiteParameter.GetZoneList("DDT2000Data", SiteKeyName)
                End If
            Catch ex As Exception
                OpenCustomDatabase()
                Return False
            End Try
            currentDatabaseParameters = CentralDatabaseSiteParameter
            DisplayFullDatabase(CentralTabZones, "Central")
            Return True
        Else
            ' central base not run, try with custom db
            OpenCustomDatabase()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reads parameters from RemoteUrl and keys its zone list by RemoteUrl itself. It returns False
    ''' without changing anything when no remote URL was accepted in InitParameters.
    ''' </summary>
    Private Function OpenRemoteDatabase() As Boolean
        If Not (RemoteUrl Is Nothing) Then
            Try
                CentralDatabaseSiteParameter = New SiteParameters(RemoteUrl, ParametersFileName)
                CentralTabZones = CentralDatabaseSiteParameter.GetZoneList("DDT2000Data", RemoteUrl)
            Catch ex As Exception
                ' On failure the user is told, the local central copy is reloaded, and its zones
                ' are shown. False is returned, so the caller keeps the previous button image.
                MsgBox("Url '" + RemoteUrl.ToString + "' is not a valid database or network is not available", _
                    MsgBoxStyle.Critical, "Open remote database error")
                OpenLocalDatabase()
                currentDatabaseParameters = CentralDatabaseSiteParameter
                DisplayFullDatabase(CentralTabZones, "Central")
                Return False
            End Try
            currentDatabaseParameters = CentralDatabaseSiteParameter
            DisplayFullDatabase(CentralTabZones, "Central")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Performs a two-step lookup: the main site's parameters file gives the URL of the
    ''' "DDT2000Data" database, found by URL reference when siteKey is empty or by site key
    ''' otherwise, and that database then gives its own parameters and zone list. Any exception,
    ''' including an invalid url, yields False.
    ''' </summary>
    Private Function LoadCentralDatabase(ByVal url As String, Optional ByVal parametersFile As String = "parameters.xml", Optional ByVal siteKey As String = "") As Boolean
        Try
            ' The tabs are cleared first, so a failed load leaves no tabs from the previous
            ' database.
            TabControlZone.TabPages.Clear()

            ' This is assigned before the parameters file is read, so MainSiteUrl stays usable by
            ' the custom zone even when the steps after it fail.
            MainSiteUrl = New Uri(url)

            MainSiteParameter = New SiteParameters(MainSiteUrl, parametersFile)

            If siteKey = "" Then
                ' search for central DDT database url in Main site
                centralDatabaseUrl = MainSiteParameter.GetUrlFromUrlRef("DDT2000Data", MainSiteUrl)
                ' Returns False when opening the central parameters or zone list throws, and the
                ' central database then counts as not loaded.
                If Not (centralDatabaseUrl Is Nothing) Then
                    ' ok --> Display db zones 
                    Try
                        CentralDatabaseSiteParameter = New SiteParameters(centralDatabaseUrl, parametersFile)
                        CentralTabZones = CentralDatabaseSiteParameter.GetZoneList("DDT2000Data", MainSiteUrl)
                    Catch ex As Exception
                        ' Cleared so that the switch button refuses to go back to a central view
                        ' that did not load.
                        CentralDatabaseSiteParameter = Nothing
                        Return False
                    End Try
                Else
                    Return False
                End If
            Else
                ' search for central DDT database url in Main site
                centralDatabaseUrl = MainSiteParameter.GetUrlFromSiteKey("DDT2000Data", siteKey)
                If Not (centralDatabaseUrl Is Nothing) Then
                    ' ok --> Display db zones 
                    Try
                        CentralDatabaseSiteParameter = New SiteParameters(centralDatabaseUrl, parametersFile)
                        CentralTabZones = CentralDatabaseSiteParameter.GetZoneList("DDT2000Data", siteKey)
                    Catch ex As Exception
                        CentralDatabaseSiteParameter = Nothing
                        Return False
                    End Try
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Shows the central zones already in memory without reading them again, with a wait cursor
    ''' while the tabs and view are rebuilt.
    ''' </summary>
    Private Sub OpenCentralDatabase()
        Cursor = Cursors.WaitCursor
        ' ok --> Display db zones 
        currentDatabaseParameters = CentralDatabaseSiteParameter
        DisplayFullDatabase(CentralTabZones, "Central")
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The setter translates tooltips only for "fr", in any letter case. It does not touch the
    ''' current view, so a new language reaches the view only when the next displayDatabase is
    ''' created.
    ''' </summary>
    Public Property Language() As String
        Get
            Language = mvar_language
        End Get
        Set(ByVal Value As String)
            mvar_language = Value

            If LCase(mvar_language) = "fr" Then
                Me.TbDbswitch.ToolTipText = "Basculer entre la base centrale et la base personnelle"
                Me.tbRemoteDb.ToolTipText = "Basculer la base centrale entre la copie locale et la base du serveur"
            End If
        End Set


    End Property

    ''' <summary>
    ''' As with Language, a new value applies only to the next view created by DisplayDatabaseZone.
    ''' </summary>
    Public Property DisplayUnusedFunctions() As Boolean
        Get
            DisplayUnusedFunctions = mvar_DisplayUnusedFunctions
        End Get
        Set(ByVal Value As Boolean)
            mvar_DisplayUnusedFunctions = Value
        End Set
    End Property

    ''' <summary>
    ''' The Current* properties read from the hosted view. Before any zone is displayed they return
    ''' "", -1 or Nothing.
    ''' </summary>
    Public ReadOnly Property CurrentFunctionName() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.CurrentFunctionName)
        End Get
    End Property

    Public ReadOnly Property CurrentFunctionAddress() As Integer
        Get
            Return If(displayDatabase Is Nothing, -1, displayDatabase.CurrentFunctionAddress)
        End Get
    End Property
    Public ReadOnly Property CurrentFunctionCANtoolId() As Integer
        Get
            Return If(displayDatabase Is Nothing, -1, displayDatabase.CurrentFunctionCANtoolId)
        End Get
    End Property
    Public ReadOnly Property CurrentFunctionCANecuId() As Integer
        Get
            Return If(displayDatabase Is Nothing, -1, displayDatabase.CurrentFunctionCANecuId)
        End Get
    End Property
    Public ReadOnly Property CurrentEcuName() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.CurrentEcuName)
        End Get
    End Property
    Public ReadOnly Property CurrentEcuHref() As System.Uri
        Get
            Return If(displayDatabase Is Nothing, Nothing, displayDatabase.CurrentEcuHref)
        End Get
    End Property
    Public ReadOnly Property CurrentEcuDescription() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.CurrentEcuDescription)
        End Get
    End Property
    Public ReadOnly Property CurrentEcuProtocol() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.CurrentEcuProtocol)
        End Get
    End Property
    Public ReadOnly Property CurrentEcuDeposit() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.CurrentEcuDeposit)
        End Get
    End Property
    Public ReadOnly Property CurrentEcuOfficialization() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.CurrentEcuOfficialization)
        End Get
    End Property
    Public ReadOnly Property CurrentProjectName() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.projectName)
        End Get
    End Property
    Public ReadOnly Property CurrentProjectCode() As String
        Get
            Return If(displayDatabase Is Nothing, "", displayDatabase.projectCode)
        End Get
    End Property
    Public ReadOnly Property CurrentProjectPicture() As System.Uri
        Get
            Return If(displayDatabase Is Nothing, Nothing, displayDatabase.projectPicture)
        End Get
    End Property
    Public ReadOnly Property CurrentProjectAddressing() As System.Uri
        Get
            Return If(displayDatabase Is Nothing, Nothing, displayDatabase.projectAddressing)
        End Get
    End Property

    ''' <summary>
    ''' The zone-derived URLs below return Nothing while CurrentTabZone is Nothing.
    ''' </summary>
    Public ReadOnly Property CurrentDbEcuList() As System.Uri
        Get
            If CurrentTabZone Is Nothing Then
                Return Nothing
            End If
            Return CurrentTabZone.ecuListUrl
        End Get
    End Property

    Public ReadOnly Property CurrentDbEcuRootUrl() As System.Uri
        Get
            If CurrentTabZone Is Nothing Then
                Return Nothing
            End If
            Return CurrentTabZone.rootUrl
        End Get
    End Property

    Public ReadOnly Property CurrentDbProjectUrl() As System.Uri
        Get
            If CurrentTabZone Is Nothing Then
                Return Nothing
            End If
            Return CurrentTabZone.ProjectsUrl
        End Get
    End Property

    Public ReadOnly Property CurrentDbProjectListUrl() As System.Uri
        Get
            If CurrentTabZone Is Nothing Then
                Return Nothing
            End If
            Return CurrentTabZone.ProjectsListUrl
        End Get
    End Property

    ''' <summary>
    ''' The Long address is narrowed with CInt, so a value outside the Integer range raises
    ''' OverflowException. With no view, Nothing is returned and the ByRef outputs keep the values
    ''' the caller passed in.
    ''' </summary>
    Public Function FindHrefTargetByIdentification(ByVal faddr As Long, ByVal idDiag As Integer, ByVal idSupp As String, ByVal idAppl As String, ByVal idVers As String, ByRef ExactIdDiag As Integer, ByRef ExactIdSupp As String, ByRef ExactIdAppl As String, ByRef ExactIdVers As String) As System.Uri
        If displayDatabase Is Nothing Then
            Return Nothing
        End If
        Return displayDatabase.FindHrefTargetByIdentification(CInt(faddr), idDiag, idSupp, idAppl, idVers, ExactIdDiag, ExactIdSupp, ExactIdAppl, ExactIdVers)
    End Function

    ''' <summary>
    ''' The same narrowing and no-view behaviour apply as in the method above; this version takes no
    ''' ByRef outputs.
    ''' </summary>
    Public Function FindExactMatchHrefTargetByIdentification(ByVal faddr As Long, ByVal idDiag As Integer, ByVal idSupp As String, ByVal idAppl As String, ByVal idVers As String) As System.Uri
        If displayDatabase Is Nothing Then
            Return Nothing
        End If
        Return displayDatabase.FindExactMatchHrefTargetByIdentification(CInt(faddr), idDiag, idSupp, idAppl, idVers)
    End Function

    Private Sub tbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        Dim res As Boolean

        If e.Button Is TbDbswitch Then
            ' The pressed state is saved before the checks below, where a pressed switch means the
            ' custom folder is in use.
            SetRegisterLocalFolderSelected(TbDbswitch.Pushed)
            If TbDbswitch.Pushed Then
                ' use of local db (ie custom zone)
                TbDbswitch.ImageIndex = 2
                OpenCustomDatabase()
                ' The remote source can only replace the central view, so its button is disabled
                ' while the custom folder is shown.
                tbRemoteDb.Enabled = False
            Else
                If CentralDatabaseSiteParameter Is Nothing Then
                    ' No central database is loaded, so the button is pressed again and the custom
                    ' view stays.
                    TbDbswitch.Pushed = True
                    tbRemoteDb.Enabled = False
                Else
                    TbDbswitch.ImageIndex = 1
                    OpenCentralDatabase()
                    tbRemoteDb.Enabled = True
                End If
            End If
        ElseIf e.Button Is tbRemoteDb Then
            ' remote db request
            If tbRemoteDb.Pushed Then
                ' use of remote db
                If OpenRemoteDatabase() Then
                    ' The image changes only when the remote source opened. On failure,
                    ' OpenRemoteDatabase has already shown the local copy.
                    tbRemoteDb.ImageIndex = 3
                End If
            Else
                ' use of local db
                OpenLocalDatabase()
                tbRemoteDb.ImageIndex = 4
            End If
        ElseIf e.Button Is TbOpen Then
            ' Choosing a folder also switches to custom mode. Pressing the button in code here
            ' does not pass through the TbDbswitch branch above, so the registry flag and the
            ' remote button are left as they were.
            res = SelectLocalFolder()
            If res = True Then

                If TbDbswitch.Pushed = False Then
                    ' use of local db (ie custom zone)
                    TbDbswitch.Pushed = True
                    TbDbswitch.ImageIndex = 2

                End If
                OpenCustomDatabase()
            End If

        End If

    End Sub

    Private Sub MenuOpenCustom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOpenCustom.Click
        Dim res As Boolean

        ' This mirrors the TbOpen branch of the toolbar handler.
        res = SelectLocalFolder()
        If res = True Then
            If TbDbswitch.Pushed = False Then
                ' use of local db (ie custom zone)
                TbDbswitch.Pushed = True
                TbDbswitch.ImageIndex = 2
            End If
            OpenCustomDatabase()
        End If
    End Sub

    Private Function SelectLocalFolder() As Boolean

        ' retrieve last selected path
        Try

            ' The dialog starts at the last saved folder. A registry failure only leaves the
            ' dialog's own default.
            CustomFolderSelector.SelectedPath = GetRegisterLocalFolder()

        Catch ex As Exception

        End Try

        CustomFolderSelector.ShowDialog()

        ' Only the path left in the dialog decides the result. An empty path returns False and
        ' leaves customDatabaseUrl unchanged.
        If (CustomFolderSelector.SelectedPath = "") Then
            Return False
        End If

        ' try to save path into register - may be not allowed
        Try

            ' Saving may be denied by registry permissions. That failure is only logged, and the
            ' folder is still used for this session.
            SetRegisterLocalFolder(CustomFolderSelector.SelectedPath)

        Catch secex As Exception

            RaiseEvent log("Security error : " + secex.Message)

        End Try

        customDatabaseUrl = New System.Uri(CustomFolderSelector.SelectedPath)
        Return True
    End Function

    ''' <summary>
    ''' Builds a one-zone, in-memory zone list for the chosen folder so that the same display path
    ''' as the central database can show it.
    ''' </summary>
    Private Function OpenCustomDatabase() As Boolean

        If customDatabaseUrl Is Nothing Then
            ' select root directory of custom db
            Try
                ' Exceptions from the dialog are swallowed. customDatabaseUrl then stays Nothing
                ' and the else branch clears the custom parameters.
                SelectLocalFolder()
            Catch ex As Exception
                '   no folder selected
            End Try
        End If

        If Not (customDatabaseUrl Is Nothing) Then
            ' create fake parameters for custom zone
            ' ok --> Display db zones 

            CustomDatabaseSiteParameter = New SiteParameters
            CustomDatabaseSiteParameter.language = mvar_language

            CustomTabZones = New SiteParameters.Zones

            With CustomTabZones
                Dim z As SiteParameters.Zone

                ' The zone name must match the "Central" passed to DisplayFullDatabase below,
                ' since the view is found by that name.
                z = .Add("Central")

                z.ecuListUrl = New System.Uri(customDatabaseUrl.ToString + "/" + "EcuList.xml")
                ' The functions list always comes from the main site: without one (its address
                ' did not load) the zone has none, and its view stays empty.
                If Not (MainSiteUrl Is Nothing) Then z.FunctionsListUrl = New System.Uri(MainSiteUrl.ToString + "/JALBEREXAddressing.xml")
                ' The custom zone has no project data, so both project URLs are Nothing.
                z.ProjectsUrl = Nothing
                z.ProjectsListUrl = Nothing
                z.rootUrl = customDatabaseUrl
                z.Custom = True

            End With
            DisplayFullDatabase(CustomTabZones, "Central")
        Else
            ' With no folder, the displayed tabs and view are left as they were.
            CustomDatabaseSiteParameter = Nothing
        End If

    End Function

    Private Sub MenuRefreshFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRefreshFolder.Click
        If Not (displayDatabase Is Nothing) Then
            ' Does nothing when no zone has been displayed yet.
            displayDatabase.refreshCustomFolder()
        End If
    End Sub

    '
    '   Function called to display the zone list
    Private Sub DisplayFullDatabase(ByVal tabZones As SiteParameters.Zones, ByVal zoneName As String)
        ' Rebuilds one tab per zone, with the caption in the current language and the tab Tag set
        ' to the zone Name, which is used to find the zone when the user changes tab.
        ' TabControlZone.Tag is kept at Nothing during the rebuild, so SelectedIndexChanged events
        ' raised by removing and adding tabs exit early.
        Dim newTab As TabPage
        Dim z As SiteParameters.Zone
        '
        '   update the zone display and display the requested zone
        TabControlZone.Tag = Nothing
        ' The loop walks from the end, so pages leaving the collection as they are disposed do not
        ' shift the indexes still to visit.
        For i As Integer = TabControlZone.TabPages.Count - 1 To 0 Step -1
            TabControlZone.TabPages(i).Dispose()
        Next
        TabControlZone.TabPages.Clear()
        For Each z In tabZones
            newTab = New TabPage(z.Description(mvar_language))
            newTab.Tag = z.Name
            TabControlZone.TabPages.Add(newTab)
        Next
        ' The zone list is stored only after all tabs exist, which turns tab-change handling back
        ' on.
        TabControlZone.Tag = tabZones
        ' The named zone is shown in whichever tab is selected after the rebuild.
        DisplayDatabaseZone(tabZones, zoneName)
    End Sub

    ''' <summary>
    ''' Replaces the hosted view. It needs a selected tab, so a zone list with no zones leaves
    ''' SelectedTab as Nothing.
    ''' </summary>
    Private Sub DisplayDatabaseZone(ByVal tabZones As SiteParameters.Zones, ByVal zoneName As String)
        '
        If Not displayDatabase Is Nothing Then
            TabControlZone.SelectedTab.Controls.Remove(displayDatabase)
            displayDatabase.Dispose()
        End If
        ' Because the field is declared WithEvents, assigning the new instance moves the
        ' forwarding handlers below to it. Language and the unused-functions flag are set before
        ' initParameters loads the zone.
        displayDatabase = New displayDatabase
        displayDatabase.Language = mvar_language
        displayDatabase.DisplayUnusedFunctions = mvar_DisplayUnusedFunctions

        displayDatabase.initParameters(tabZones.Item(zoneName))
        displayDatabase.Dock = DockStyle.Fill
        ' Clearing the tab ensures it holds only the new view.
        TabControlZone.SelectedTab.Controls.Clear()
        TabControlZone.SelectedTab.Controls.Add(displayDatabase)
    End Sub

    Private Sub TabControlZone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlZone.SelectedIndexChanged
        Dim tabZones As SiteParameters.Zones
        '
        If TabControlZone.Tag Is Nothing Then Exit Sub
        If TabControlZone.TabPages.Count = 0 Then
            Exit Sub
        End If
        ' The type check by name guards the cast; the selected tab's Tag then names the zone to
        ' display.
        If TabControlZone.Tag.GetType.Name = "Zones" Then
            tabZones = CType(TabControlZone.Tag, SiteParameters.Zones)
            DisplayDatabaseZone(tabZones, CStr(TabControlZone.SelectedTab.Tag))
        End If
    End Sub

    ''' <summary>
    ''' The single view currently shown; it is replaced, never reused, each time a zone is
    ''' displayed.
    ''' </summary>
    Private WithEvents displayDatabase As displayDatabase

    ''' <summary>
    ''' The handlers from here on forward each view event unchanged, so the host never needs to
    ''' re-attach to a replaced view.
    ''' </summary>
    Private Sub displayDatabase_EcuChange() Handles displayDatabase.EcuChange
        RaiseEvent EcuChange()
    End Sub

    Private Sub displayDatabase_EcuSelected(ByVal ecuName As String, ByVal ecuHref As System.Uri, ByVal functionAddr As Long, ByVal functionName As String) Handles displayDatabase.EcuSelected
        RaiseEvent EcuSelected(ecuName, ecuHref, functionAddr, functionName)
    End Sub
    Private Sub displayDatabase_FunctionSelected(ByVal functionAddr As Long, ByVal functionName As String) Handles displayDatabase.FunctionSelected
        RaiseEvent FunctionSelected(functionAddr, functionName)
    End Sub

    Private Sub displayDatabase_ProjectChanged(ByVal prjCode As String, ByVal prjName As String) Handles displayDatabase.ProjectChanged
        RaiseEvent ProjectChanged(prjCode, prjName)
    End Sub

    Private Sub displayDatabase_log(ByVal msg As String) Handles displayDatabase.log
        RaiseEvent log(msg)
    End Sub

End Class
