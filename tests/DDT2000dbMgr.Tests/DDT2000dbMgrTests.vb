Imports System.IO

''' <summary>Each test class gets its own temp folder for the small files it writes.</summary>
Public MustInherit Class TempFolder
    Implements IDisposable
    ''' <summary>
    ''' GetRandomFileName gives a new name for each instance, and xUnit builds one instance per
    ''' test, so each test writes into a folder of its own.
    ''' </summary>
    Protected ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Protected Sub New()
        ' The base constructor runs before the body of a derived constructor, so the folder
        ' already exists when the fixtures call Write.
        Directory.CreateDirectory(Dir)
    End Sub

    ''' <summary>
    ''' The name may hold a sub-folder, as in "site\parameters.xml", which must be created first.
    ''' The returned file Uri is what the library classes are given.
    ''' </summary>
    Protected Function Write(ByVal name As String, ByVal xml As String) As Uri
        File.WriteAllText(Path.Combine(Dir, name), xml)
        Return New Uri(Path.Combine(Dir, name))
    End Function

    ''' <summary>
    ''' Recursive delete, which xUnit triggers after each test, removing every file and sub-folder
    ''' the test wrote.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub
End Class

Public Class SiteParametersTests
    Inherits TempFolder
    Private ReadOnly params As Global.DDT2000dbMgr.SiteParameters

    ''' <summary>
    ''' Fixture with three urlRef entries: a default entry that has an eculist and one zone, one
    ''' entry keyed by a URL, and one keyed by a plain word.
    ''' </summary>
    Public Sub New()
        params = New Global.DDT2000dbMgr.SiteParameters(Write("parameters.xml",
            "<parameter><ddt>" &
            "<urlRef ref='default'><url>http://main/db</url><eculist>ecus.xml</eculist>" &
            "<description><en>Main</en></description>" &
            "<zone name='Lab'><url>http://lab/db</url><functionslist>http://lab/fct.xml</functionslist>" &
            "<description><en>Lab zone</en><fr>Zone labo</fr></description></zone></urlRef>" &
            "<urlRef ref='http://srv/App'><url>http://srv/data</url></urlRef>" &
            "<urlRef ref='plant'><url>http://plant/data</url></urlRef>" &
            "</ddt></parameter>"))
    End Sub

    <Fact>
    Public Sub UrlRefIsChosenByRequestUrl()
        Assert.Equal("http://srv/data", params.GetUrlFromUrlRef("ddt", New Uri("http://SRV/app")).ToString)
    End Sub

    <Fact>
    Public Sub UrlRefIsChosenBySiteKey()
        ' Key "PLANT" must likewise match ref 'plant' whatever the case.
        Assert.Equal("http://plant/data", params.GetUrlFromSiteKey("ddt", "PLANT").ToString)
    End Sub

    <Fact>
    Public Sub UnknownUrlOrKeyFallsBackToDefault()
        Assert.Equal("http://main/db", params.GetUrlFromUrlRef("ddt", New Uri("http://other/")).ToString)
        Assert.Equal("http://main/db", params.GetUrlFromSiteKey("ddt", "office").ToString)
    End Sub

    <Fact>
    Public Sub ZonesHoldTheirUrlsAndDescriptions()
        ' The result is indexed by zone name, with the default entry under C_DEFAULT_DATABASE.
        Dim zones = params.GetZoneList("ddt", "office")
        Dim central = zones(Global.DDT2000dbMgr.SiteParameters.C_DEFAULT_DATABASE)
        Assert.Equal("http://main/db/ecus.xml", central.ecuListUrl.ToString)
        ' The default entry has only an English description, so asking for "fr" returns the
        ' English text "Main".
        Assert.Equal("Main", central.Description("fr"))
        Dim lab = zones("Lab")
        Assert.Equal("http://lab/db", lab.rootUrl.ToString)
        ' functionslist is already absolute, so it is kept as written.
        Assert.Equal("http://lab/fct.xml", lab.FunctionsListUrl.ToString)
        Assert.Equal("Zone labo", lab.Description("fr"))
        Assert.Equal("Lab zone", lab.Description("en"))
    End Sub
End Class

Public Class d2kAddressingTests
    Inherits TempFolder
    Private ReadOnly fcts As New Global.DDT2000dbMgr.d2kAddressing.EcuFunctions

    Public Sub New()
        ' The third Function has an Address but no Name.
        fcts.load(Write("addressing.xml",
            "<Functions xmlns='DiagnosticAddressingSchema.xml'>" &
            "<Function Name='UCH' Address='38'><XId>1857</XId><RId>1601</RId>" &
            "<Name xml:lang='en'>Body</Name><Name xml:lang='fr'>Habitacle</Name></Function>" &
            "<Function Name='INJ' Address='122'/><Function Address='5'/></Functions>"))
    End Sub

    <Fact>
    Public Sub FunctionsWithNameAndAddressAreLoaded()
        ' The names come back in document order. The nameless function at address 5 is not loaded,
        ' so looking up 5 gives Nothing.
        Assert.Equal(New Object() {"UCH", "INJ"}, fcts.Names.ToArray)
        Assert.Equal("INJ", fcts(122).Name)
        Assert.Null(fcts(5))
    End Sub

    <Fact>
    Public Sub CanIdsAreReadOrLeftAtMinusOne()
        ' XId becomes CanToolId and RId becomes CanEcuId. INJ has neither, so both stay at -1.
        Assert.Equal(1857, fcts(38).CanToolId)
        Assert.Equal(1601, fcts(38).CanEcuId)
        Assert.Equal(-1, fcts(122).CanToolId)
        Assert.Equal(-1, fcts(122).CanEcuId)
    End Sub

    <Fact>
    Public Sub NamesPerLanguageFallBackToTheFunctionName()
        Assert.Equal("Habitacle", fcts(38).Description("fr"))
        Assert.Equal("Body", fcts(38).Description("en"))
        ' "de" has no Name element, so the description falls back to the Name attribute, "UCH".
        Assert.Equal("UCH", fcts(38).Description("de"))
    End Sub
End Class

Public Class d2kprojectsTests
    Inherits TempFolder
    Private ReadOnly prjs As Global.DDT2000dbMgr.d2kprojects

    Public Sub New()
        ' The relative addressing paths are resolved against this base Uri.
        prjs = New Global.DDT2000dbMgr.d2kprojects(New Uri("http://db/prj"), Write("projects.xml",
            "<projects><DefaultAddressing>addr.xml</DefaultAddressing>" &
            "<Manufacturer><name>Maker</name><project code='X61' name='Van'><addressing>x61.xml</addressing></project>" &
            "<project code='B90'/></Manufacturer></projects>"))
    End Sub

    <Fact>
    Public Sub ProjectIsFoundByCode()
        Dim p = prjs.GetProjectByCode("X61")
        Assert.Equal("Van", p.Name)
        Assert.Equal("http://db/prj/x61.xml", p.Addressing.ToString)
        ' B90 has no name attribute, and its Name falls back to the code.
        Assert.Equal("B90", prjs.GetProjectByCode("B90").Name)
    End Sub

    <Fact>
    Public Sub UnknownCodeFallsBackToTheDefaultProject()
        Dim p = prjs.GetProjectByCode("Z99")
        ' An unknown code returns the same DefaultProject instance, and its addressing comes from
        ' DefaultAddressing.
        Assert.Same(prjs.DefaultProject, p)
        Assert.Equal("http://db/prj/addr.xml", p.Addressing.ToString)
    End Sub
End Class

Public Class d2kEcuListTests
    Inherits TempFolder
    Private ReadOnly listUrl As Uri
    Private ReadOnly list As New Global.DDT2000dbMgr.d2kEcuList

    Public Sub New()
        ' Three targets share address 38, with versions 0203, 0204 and 0210, and D alone sits at
        ' 122. This setup is what the version-selection tests below rely on.
        Ecu("a.xml", "A", 38, "0203")
        Ecu("b.xml", "B", 38, "0204")
        Ecu("c.xml", "C", 38, "0210")
        Ecu("d.xml", "D", 122, "0100")
        listUrl = New Uri(Path.Combine(Dir, "eculist.xml"))
        ' The list file is created in the same folder as the ECU files, and EcuListUrl then points
        ' at it.
        list.CreateEcuList(listUrl)
        list.EcuListUrl = listUrl
    End Sub

    Private Sub Ecu(ByVal file As String, ByVal name As String, ByVal addr As Integer, ByVal version As String)
        ' DiagVersion 12, Supplier 777 and Soft 0A01 are fixed, so Version is the only value that
        ' tells the three address-38 targets apart.
        Write(file, "<xml xmlns:ddt='http://www-diag.jalberex.com/2002/ECU'><ddt:Target Name='" & name & "'>" &
            "<ddt:Function Name='F" & addr & "' Address='" & addr & "'/>" &
            "<ddt:AutoIdents><ddt:AutoIdent DiagVersion='12' Supplier='777' Soft='0A01' Version='" & version & "'/></ddt:AutoIdents>" &
            "<ddt:CAN><ddt:SendId/></ddt:CAN></ddt:Target></xml>")
    End Sub

    Private Function Find(ByVal version As String, ByRef exactVers As String) As String
        Dim d As Integer, s As String = Nothing, a As String = Nothing
        ' The other identification values match every fixture. d, s and a receive outputs the
        ' tests ignore, and exactVers receives the version of the chosen target.
        Return list.GetTargetName(list.FindTargetByIdentification(38, 12, "777", "0A01", version, d, s, a, exactVers))
    End Function

    <Fact>
    Public Sub CreateEcuListGroupsTargetsByFunction()
        ' One Function node per address, 38 and 122, when the project code is empty.
        Assert.Equal(2, list.FindFunctionListByProjectCode("").Count)
        Dim fct = list.Document.SelectSingleNode("/ecus/Function[@Address='38']")
        Assert.Equal(3, list.FindTargetListFromFunctionByProjectCode(fct, "").Count)
        Dim tgt = list.FindTargetByName("D")
        Assert.Equal("d.xml", list.GetTargetHref(tgt))
        Assert.Equal(122, list.GetFctAddress(list.GetTargetFctNode(tgt)))
        ' The CAN element is the only protocol information in the file, and it gives "DiagOnCAN".
        Assert.Equal("DiagOnCAN", list.GetTargetProtocol(tgt))
    End Sub

    <Fact>
    Public Sub CheckEcuListFailsOnceAFileIsAdded()
        Assert.True(list.CheckEcuList(listUrl))
        Ecu("e.xml", "E", 38, "0300")
        ' The list now lacks e.xml, so the check fails until the list is built again.
        Assert.False(list.CheckEcuList(listUrl))
    End Sub

    <Fact>
    Public Sub IdentificationTakesTheHighestVersionBelow()
        Dim v As String = Nothing
        ' For 0205 the versions below are 0203 and 0204, and the highest of them, 0204, selects B.
        Assert.Equal("B", Find("0205", v))
        Assert.Equal("0204", v)
    End Sub

    <Fact>
    Public Sub IdentificationTakesTheLowestVersionAboveWhenNoneBelow()
        Dim v As String = Nothing
        ' For 0201 no version is lower, so the lowest above it, 0203, selects A.
        Assert.Equal("A", Find("0201", v))
        Assert.Equal("0203", v)
    End Sub

    <Fact>
    Public Sub IdentificationTakesTheExactMatch()
        Dim v As String = Nothing
        ' 0210 matches C exactly.
        Assert.Equal("C", Find("0210", v))
    End Sub
End Class

''' <summary>
''' The selector as the programs start it: hosted on a shown form (its Load reads the custom folder
''' from the per-user key Diag\Scan), then InitParameters with the server address.
''' </summary>
Public Class d2kDatabaseSelectorTests
    Inherits TempFolder
    Implements IDisposable
    ''' <summary>
    ''' Visual Basic's SaveSetting and GetSetting store their values under this per-user registry
    ''' path.
    ''' </summary>
    Private Const ScanKey As String = "SOFTWARE\VB and VBA Program Settings\DDT\Diag\Scan"
    ''' <summary>
    ''' The user's earlier LocalFolder value, or Nothing if there was none, which Close puts back.
    ''' </summary>
    Private ReadOnly savedFolder As Object
    Private ReadOnly form As New Form
    Private ReadOnly sel As New Global.DDT2000dbMgr.d2kDatabaseSelector

    ''' <summary>
    ''' The central folder has no parameters file, and this is what makes the central database fail
    ''' to load.
    ''' </summary>
    Public Sub New()
        ' The main site: the addressing file, and a central database without its parameters file.
        Directory.CreateDirectory(Path.Combine(Dir, "site"))
        Directory.CreateDirectory(Path.Combine(Dir, "central"))
        Directory.CreateDirectory(Path.Combine(Dir, "custom"))
        Write(Path.Combine("site", "parameters.xml"), "<parameter><DDT2000Data><urlRef ref='default'><url>" &
            New Uri(Path.Combine(Dir, "central")).ToString & "</url></urlRef></DDT2000Data></parameter>")
        Write(Path.Combine("site", "JALBEREXAddressing.xml"),
            "<Functions xmlns='DiagnosticAddressingSchema.xml'><Function Name='INJ' Address='122'/></Functions>")
        Write(Path.Combine("custom", "inj.xml"), "<xml xmlns:ddt='http://www-diag.jalberex.com/2002/ECU'><ddt:Target Name='INJ'>" &
            "<ddt:Function Name='INJ' Address='122'/><ddt:CAN><ddt:SendId/></ddt:CAN></ddt:Target></xml>")
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ScanKey)
            savedFolder = k.GetValue("LocalFolder")
            ' Points the selector's custom folder at the test folder, which holds one target for
            ' address 122.
            k.SetValue("LocalFolder", Path.Combine(Dir, "custom"))
        End Using
        sel.Dock = DockStyle.Fill
        form.Controls.Add(sel)
        ' Showing the form raises the selector's Load, which reads the key set above.
        form.Show()
    End Sub

    ''' <summary>
    ''' The form is disposed first, then the registry value is restored or removed, and last the
    ''' base class deletes the temp folder.
    ''' </summary>
    Private Sub Close() Implements IDisposable.Dispose
        form.Dispose()
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ScanKey)
            If savedFolder Is Nothing Then k.DeleteValue("LocalFolder", False) Else k.SetValue("LocalFolder", savedFolder)
        End Using
        MyBase.Dispose()
    End Sub

    <Fact>
    Public Sub CentralDatabaseThatFailsToLoadGivesWayToTheCustomFolder()
        ' The site folder gives both the central URL and the addressing file used once the
        ' selector falls back.
        sel.InitParameters(New Uri(Path.Combine(Dir, "site")).ToString)
        Assert.Equal("All Projects", sel.CurrentProjectCode)
        Assert.Equal(New Uri(Path.Combine(Dir, "site")).ToString & "/JALBEREXAddressing.xml", sel.CurrentProjectAddressing.ToString)
    End Sub

    <Fact>
    Public Sub ServerAddressThatIsNoUrlLeavesTheCustomFolderWithoutProject()
        ' A server name that is not a URL yields no project, so the text properties are empty and
        ' the object properties are Nothing.
        sel.InitParameters("ddt-server")
        Assert.Equal("", sel.CurrentProjectCode)
        Assert.Equal("", sel.CurrentProjectName)
        Assert.Null(sel.CurrentProjectPicture)
        Assert.Null(sel.CurrentProjectAddressing)
    End Sub
End Class
