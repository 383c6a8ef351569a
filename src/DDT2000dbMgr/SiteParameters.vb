Option Strict On
Option Explicit On 

Imports System.Xml

''' <summary>
''' Wraps one parameters file. Each site element under parameter holds urlRef entries chosen by
''' request address or site key, and each entry falls back to the one with ref="default".
''' </summary>
Public Class SiteParameters

    Private Const C_NODE_PARAMETER As String = "parameter"

    Private Const C_NODE_URLREF As String = "urlRef"

    Private Const C_ATTR_URLREF_REF As String = "ref"
    Private Const C_VALUE_URLREF_REF_DEFAULT As String = "default"

    Private Const C_NODE_URL As String = "url"
    Private Const C_NODE_ECULIST As String = "eculist"
    Private Const C_NODE_FCTLIST As String = "functionslist"
    Private Const C_NODE_PRJLIST_NODE As String = "projects"
    Private Const C_NODE_PRJLIST_URL As String = "url"
    Private Const C_NODE_PRJLIST_FILE As String = "file"
    Private Const C_NODE_ZONE As String = "zone"
    Private Const C_ATTR_ZONE_NAME As String = "name"
    Private Const C_NODE_ZONE_DESC As String = "description"

    Private Const C_DEFAULT_ECULIST As String = "eculist.xml"

    Private Const C_DEFAULT_PARAMETERSFILE As String = "parameters.xml"
    Private Const C_DEFAULT_PRJLISTFILE As String = ""
    Private Const C_DEFAULT_PRJLISTURL As String = ""

    Private Const C_PROJECT_ALL As String = "All projects"

    Public Const C_DEFAULT_DATABASE As String = "Central"

    ' path containing the ddt2000 parameters files
    ' This path is a valid HTTP url
    ' Generaly, it is parameter/parameters.xml root file
    ' or parameter.xml for a specific database.
    Private mvar_Url As Uri = Nothing
    Private oDoc As XmlDocument = Nothing

    ' language used default and if tranlation not exist.
    ' is not equal at current language (continue formtable not linked with current language set)
    Private mvar_language As String

    ''' <summary>
    ''' This leaves oDoc as Nothing, so every lookup throws until Url is set.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal url As Uri)
        Me.mvar_Url = url

        oDoc = New XmlDocument
        ' With no resolver, a DTD or external entity referenced by the file is not fetched
        ' while loading.
        oDoc.XmlResolver = Nothing
        oDoc.Load(me.mvar_Url.ToString)
    End Sub

    Public Sub New(ByVal url As Uri, ByVal parametersFile As String)
        ' set current path or UNC of parameters.xml and
        ' add parameters.xml to path if not explicity define
        ' =====================
        Me.mvar_Url = new Uri( url, url.AbsolutePath & "/" & parametersFile)

        oDoc = New XmlDocument
        oDoc.XmlResolver = Nothing
        ' load parameters.xml of current url
        ' ===================================
        oDoc.Load(me.mvar_Url.ToString)
    End Sub

    Public Property language() As String
        Get
            Return mvar_language
        End Get
        Set(ByVal Value As String)
            mvar_language = Value
        End Set
    End Property

    Public Property Url() As Uri
        Get
            Return Me.mvar_Url
        End Get
        Set(ByVal Value As Uri)
            ' set the Uri of the parameters.xml file
            Me.mvar_Url = Value

            ' load the parameters file
            oDoc = New XmlDocument
            oDoc.XmlResolver = Nothing
            ' oDoc is replaced before loading, so if Load throws, the object keeps the new Url
            ' and an empty document. Later lookups then find nothing instead of throwing
            ' "Parameters file not define".
            oDoc.Load(Me.Url.ToString)
        End Set
    End Property

    '------------------------------
    ' site node in the parameters.xml file 
    ' retrieve from the site name
    ' return is a XMLElement of type "parameter"
    '------------------------------
    Public Function GetSiteNode(ByVal siteName As String) As XmlNode
        If oDoc Is Nothing Then Throw New Exception("Parameters file not define")

        ' select the siteName node in the parameters.xml file
        ' ===================================================

        Return oDoc.SelectSingleNode(C_NODE_PARAMETER & "/" & siteName)
    End Function

    '------------------------------
    ' sub site node in the parameters.xml file 
    ' retrieve from the site name and the request url
    '
    ' return is a XMLElement of type "urlRef"
    ' otherwise Nothing
    '------------------------------
    Public Function GetSiteNodeFromUrlRef(ByVal siteName As String, ByVal urlRef As Uri) As XmlNode
        If oDoc Is Nothing Then Throw New Exception("Parameters file not define")

        Dim nodeRef As XmlElement = Nothing
        Dim nodeItem As XmlElement

        ' siteName is placed in the XPath as an element name, so it must be a valid XML name
        ' or SelectNodes throws.
        For Each nodeItem In oDoc.SelectNodes(C_NODE_PARAMETER & "/" & siteName & "/" & C_NODE_URLREF)

            Dim nodeAttr As XmlNode = nodeItem.SelectSingleNode("@" & C_ATTR_URLREF_REF)

            If Not nodeAttr Is Nothing Then
                ' The "default" check is case-sensitive, so ref="Default" is treated as an
                ' ordinary reference and not as the fallback.
                If nodeAttr.Value <> C_VALUE_URLREF_REF_DEFAULT Then
                    ' find a node that contains a specific url for site
                    ' get site node from url
                    ' =========================================

                    If nodeAttr.Value.IndexOf(":") <> -1 Then
                        Try
                            Dim url As Uri = New Uri(nodeAttr.Value)

                            ' The whole address, including port and query, is compared without
                            ' regard to case. The first matching urlRef in document order
                            ' wins.
                            If LCase(urlRef.ToString) = LCase(url.ToString) Then
                                nodeRef = nodeItem
                                Exit For
                            End If

                        Catch ex As Exception
                            ' not an url, ignore

                        End Try
                    End If

                End If
            End If
        Next

        ' find the default url
        ' search default, with key "default"
        ' ==========================================
        If nodeRef Is Nothing Then
            ' The fallback is the first urlRef with ref="default". Nothing is returned when
            ' the site has neither a match nor a default.
            nodeRef = CType(oDoc.SelectSingleNode(C_NODE_PARAMETER & "/" & siteName & "/" & C_NODE_URLREF & "[@" & C_ATTR_URLREF_REF & "=""" & C_VALUE_URLREF_REF_DEFAULT & """]"), XmlElement)
        End If

        Return nodeRef
    End Function

    '------------------------------
    ' sub site node in the parameters.xml file 
    ' retrieve from the site name and the request url
    '
    ' return is a XMLElement of type "urlRef"
    ' otherwise Nothing
    '------------------------------
    Public Function GetSiteNodeFromSiteKey(ByVal siteName As String, ByVal SiteKey As String) As XmlNode
        Dim nodeRef As XmlElement = Nothing

        If oDoc Is Nothing Then Throw New Exception("Parameters file not define")

        ' find a node that contains a specific siteKey
        ' ==============================
        For Each nodeItem As XmlElement In oDoc.SelectNodes(C_NODE_PARAMETER & "/" & siteName & "/" & C_NODE_URLREF)

            Dim nodeAttr As XmlNode = nodeItem.SelectSingleNode("@" & C_ATTR_URLREF_REF)

            If Not nodeAttr Is Nothing Then
                If nodeAttr.Value <> C_VALUE_URLREF_REF_DEFAULT Then
                    ' Keys are compared without regard to case, and the first match wins. A
                    ' key equal to "default" never matches here but still reaches the default
                    ' entry through the fallback below.
                    If (LCase(SiteKey) = LCase(nodeAttr.Value)) Then
                        ' get url from url information
                        ' =========================================

                        nodeRef = nodeItem
                        Exit For
                    End If
                End If
            End If
        Next

        ' no reference found, take the default url
        ' search default, with key "default"
        ' ==========================================
        If nodeRef Is Nothing Then
            nodeRef = CType(oDoc.SelectSingleNode(C_NODE_PARAMETER & "/" & siteName & "/" & C_NODE_URLREF & "[@" & C_ATTR_URLREF_REF & "=""" & C_VALUE_URLREF_REF_DEFAULT & """]"), XmlElement)
        End If

        Return nodeRef

    End Function

    '------------------------------
    ' url to use for the request reference 
    ' from the "urlRef" node
    '
    ' return is a valid url defined in the XML parameters.xml
    '------------------------------
    Public Function GetUrlFromUrlRef(ByVal siteName As String, ByVal urlRef As Uri) As Uri
        If oDoc Is Nothing Then Throw New Exception("Parameters file not define")

        Dim nodeRef As XmlElement = CType(GetSiteNodeFromUrlRef(siteName, urlRef), XmlElement)

        ' When no urlRef is found, execution leaves the If and the function returns Nothing.
        If Not nodeRef Is Nothing Then
            Dim node As XmlNode

            node = nodeRef.SelectSingleNode(C_NODE_URL)
            If Not node Is Nothing Then
                ' An empty url element has no text node, so reading its value throws. The
                ' value must be an absolute address for New Uri.
                Dim value As String = node.SelectSingleNode("text()").Value

                Return New Uri(value)
            Else
                ' do not define an url for the reference
                Return Nothing
            End If
        End If

    End Function

    Public Function GetUrlFromSiteKey(ByVal siteName As String, ByVal SiteKey As String) As Uri
        If oDoc Is Nothing Then Throw New Exception("Parameters file not define")

        Dim nodeRef As XmlElement = CType(GetSiteNodeFromSiteKey(siteName, SiteKey), XmlElement)

        If Not nodeRef Is Nothing Then
            Dim node As XmlNode

            node = nodeRef.SelectSingleNode(C_NODE_URL)
            If Not node Is Nothing Then
                Dim value As String = node.SelectSingleNode("text()").Value

                Return New Uri(value)
            Else
                ' do not define an url for the reference
                Return Nothing
            End If
        End If

    End Function

    '------------------------------
    ' zone list available for the current module
    '------------------------------
    Public Function GetZoneList(ByVal siteName As String, ByVal urlRef As Uri) As Zones
        Return GetZoneList(GetSiteNodeFromUrlRef(siteName, urlRef))
    End Function

    Public Function GetZoneList(ByVal siteName As String, ByVal SiteKey As String) As Zones
        Return GetZoneList(GetSiteNodeFromSiteKey(siteName, SiteKey))
    End Function

    Public Function GetZoneList(ByVal nodeRef As XmlNode) As Zones
        Dim list As New Zones
        Dim node As XmlNode
        Dim nodeAttr As XmlNode

        ' This also throws when nodeRef is Nothing, which happens when the site has neither a
        ' matching nor a default urlRef.
        If oDoc Is Nothing Or nodeRef Is Nothing Then Throw New Exception("Parameters file not define")

        ' The urlRef node itself is always read as the first zone under the name "Central",
        ' and its zone children follow. A child zone named "Central" or two zones with the
        ' same name make Hashtable.Add throw ArgumentException.
        list.Add(ReadZoneField(C_DEFAULT_DATABASE, nodeRef))

        For Each node In nodeRef.SelectNodes(C_NODE_ZONE)
            nodeAttr = node.SelectSingleNode("@" & C_ATTR_ZONE_NAME)
            If Not nodeAttr Is Nothing Then
                ' Zone elements without a name attribute are skipped.
                list.Add(ReadZoneField(nodeAttr.Value, node))
            End If
        Next

        Return list

    End Function

    Private Function ReadZoneField(ByVal name As String, ByVal Node As XmlNode) As Zone
        Dim zone As New Zone(name)
        Dim nodeField As XmlNode
        Dim nodeChild As XmlNode
        Dim nodeUrl As XmlNode
        Dim nodeFile As XmlNode

        nodeField = Node.SelectSingleNode("url")
        If Not nodeField Is Nothing Then
            zone.rootUrl = New Uri(nodeField.SelectSingleNode("text()").Value)

            nodeChild = Node.SelectSingleNode(C_NODE_ECULIST)

            If Not nodeChild Is Nothing Then
                ' eculist is build with the root path
                zone.ecuListUrl = New Uri(zone.rootUrl, zone.rootUrl.AbsolutePath & "/" & nodeChild.SelectSingleNode("text()").Value)
            End If
        End If

        nodeField = Node.SelectSingleNode(C_NODE_FCTLIST)

        ' Unlike the eculist, this value is parsed on its own and is not joined to rootUrl, so
        ' it must be an absolute address.
        If Not nodeField Is Nothing Then
            ' this path is like node REF ECULIST
            zone.FunctionsListUrl = New Uri(nodeField.SelectSingleNode("text()").Value)
        End If

        nodeChild = Node.SelectSingleNode(C_NODE_PRJLIST_NODE)
        If Not nodeChild Is Nothing Then
            nodeUrl = nodeChild.SelectSingleNode(C_NODE_PRJLIST_URL)
            If Not nodeUrl Is Nothing Then
                ' store the root path of projects.xml file
                ' ====================================
                zone.ProjectsUrl = New Uri(nodeUrl.SelectSingleNode("text()").Value)

                ' store the projects.xml file name with root of path
                ' ====================================
                nodeFile = nodeChild.SelectSingleNode(C_NODE_PRJLIST_FILE)

                If Not nodeFile Is Nothing Then
                    zone.ProjectsListUrl = New Uri(zone.ProjectsUrl, zone.ProjectsUrl.AbsolutePath & "/" & nodeFile.SelectSingleNode("text()").Value)
                End If
            End If
        End If

        ' add description fields for the current zone
        ' =======================================
        For Each nodeField In Node.SelectNodes("description/*")
            zone.AddDescription(nodeField.LocalName, nodeField.SelectSingleNode("text()").Value)
        Next

        Return zone
    End Function

    ''' <summary>
    ''' Zones keyed by name. Adding a name that is already present throws.
    ''' </summary>
    Public Class Zones
        Implements IEnumerable

        ''' <summary>
        ''' Hashtable keys are case-sensitive and enumeration order is not insertion order, so
        ''' "Central" is not guaranteed to come first when looping over Zones.
        ''' </summary>
        Private tabZones As New Hashtable

        Public Function Add(ByVal zone As Zone) As Zone
            tabZones.Add(zone.Name, zone)
            Return zone
        End Function

        Public Function Add(ByVal zoneName As String) As Zone
            Dim zone As Zone

            zone = New Zone(zoneName)
            tabZones.Add(zone.Name, zone)
            Return zone
        End Function

        Default Public ReadOnly Property Item(ByVal zoneName As String) As Zone
            Get
                ' An unknown zone name returns Nothing.
                Return CType(tabZones.Item(zoneName), Zone)
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return tabZones.Values.GetEnumerator
        End Function

    End Class

    ''' <summary>
    ''' Addresses and per-language descriptions of one zone. Properties left unset stay Nothing.
    ''' </summary>
    Public Class Zone
        Private mvar_custom As Boolean = False
        Private mvar_name As String
        Private mvar_rootUrl As Uri
        Private mvar_EcuListUrl As Uri
        Private mvar_FunctionsListUrl As Uri
        Private mvar_ProjectsListUrl As Uri
        Private mvar_ProjectsUrl As Uri

        Private mvar_description As Hashtable

        Public Sub New(ByVal Name As String)
            mvar_name = Name
            mvar_description = New Hashtable
        End Sub

        Public Sub AddDescription(ByVal language As String, ByVal description As String)
            mvar_description.Add(language, description)
        End Sub

        Public Function Description(ByVal language As String) As String
            ' Without descriptions the zone name is shown. Otherwise the exact language is
            ' used, then any other description in Hashtable order, which is not necessarily
            ' the first one added.
            If mvar_description.Count = 0 Then Return mvar_name
            ' language is a key to extract
            ' =================================
            If mvar_description.ContainsKey(language) Then Return CType(mvar_description.Item(language), String)
            ' language is not a defined key
            ' take the first
            ' ======================================
            For Each item As String In mvar_description.Values
                Return item
            Next
        End Function

        Public ReadOnly Property Name() As String
            Get
                Name = mvar_name
            End Get
        End Property

        Public Property Custom() As Boolean
            Get
                Custom = mvar_custom
            End Get
            Set(ByVal Value As Boolean)
                mvar_custom = Value
            End Set
        End Property

        Public Property rootUrl() As Uri
            Get
                Return mvar_rootUrl
            End Get
            Set(ByVal Value As Uri)
                mvar_rootUrl = Value
            End Set
        End Property

        Public Property ecuListUrl() As Uri
            Get
                Return mvar_EcuListUrl
            End Get
            Set(ByVal Value As Uri)
                mvar_EcuListUrl = Value
            End Set
        End Property

        Public Property FunctionsListUrl() As Uri
            Get
                Return mvar_FunctionsListUrl
            End Get
            Set(ByVal Value As Uri)
                mvar_FunctionsListUrl = Value
            End Set
        End Property

        Public Property ProjectsListUrl() As Uri
            Get
                Return mvar_ProjectsListUrl
            End Get
            Set(ByVal Value As Uri)
                mvar_ProjectsListUrl = Value
            End Set
        End Property

        Public Property ProjectsUrl() As Uri
            Get
                Return mvar_ProjectsUrl
            End Get
            Set(ByVal Value As Uri)
                mvar_ProjectsUrl = Value
            End Set
        End Property

    End Class
End Class
