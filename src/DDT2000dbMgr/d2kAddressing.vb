' Loads a table of ECU functions from an XML addressing document, along with the tool's own
' address and CAN broadcast id. EcuFunctions.load reads the Tool element first and then each
' Function element under the namespace-qualified Functions root. For each function it builds an
' EcuFunction and passes it through Add, which keeps three ArrayLists aligned by index. The
' default indexer looks up an address in the address list and returns the entry at the same
' position. EcuFunction holds descriptions per language and falls back to its Name when the
' requested language is not stored.
Imports System.Xml

Public Class d2kAddressing
    Public Class EcuFunctions
        Implements System.Collections.IEnumerable

        'Default file use to initialize EcuFunctions
        Private Const C_DEFAULTPROTOCOLLIST As String = _
            "<ProtocolList>" & _
            "    <Protocol Code=""7"" InitMode=""3"" MultiPoint=""1"" Name=""DiagOnCAN""><Search/></Protocol>" & _
            "    <Protocol Code=""4"" InitMode=""2"" MultiPoint=""0"" Name=""KWP2000 FastInit MonoPoint""><Search/></Protocol>" & _
            "    <Protocol Code=""6"" InitMode=""2"" MultiPoint=""1"" Name=""KWP2000 FastInit MultiPoint""></Protocol>" & _
            "    <Protocol Code=""1"" InitMode=""0"" MultiPoint=""0"" Name=""ISO8""><Search/></Protocol>" & _
            "    <Protocol Code=""2"" InitMode=""1"" MultiPoint=""0"" Name=""KWP2000 Init 5 Baud Type I""><Search/></Protocol>" & _
            "    <Protocol Code=""3"" InitMode=""1"" MultiPoint=""1"" Name=""KWP2000 Init 5 Baud Type I and II""></Protocol>" & _
            "    <Protocol Code=""8"" InitMode=""255"" MultiPoint=""1"" Name=""CAN Messaging""/>" & _
            "</ProtocolList>"

        '/////////////////////////////////////
        'xsd addressing
        '/////////////////////////////////////

        'xsd addressing for XPath expression ( using with XmlNamespaceManager)
        Public Const C_NAMESPACE_PREFIX_ADDR As String = "A"
        ''' <summary>
        ''' Must equal the namespace URI declared in the loaded document: elements in another
        ''' namespace, or in none, match none of the "A:" queries, so load adds nothing and keeps
        ''' the tool defaults.
        ''' </summary>
        Public Const C_NAMESPACE_URI_ADDR As String = "DiagnosticAddressingSchema.xml"
        Private Const C_RA_NODEROOT As String = "A:Functions"

        Private Const C_RA_NODE_PROTLIST As String = "A:ProtocolList"
        Private Const C_RA_NODE_PROT As String = "A:Protocol"
        Private Const C_RA_NODE_SEARCH As String = "A:Search"
        Private Const C_RA_ATTR_PROT_CODE As String = "Code"
        Private Const C_RA_ATTR_PROT_IMODE As String = "InitMode"
        Private Const C_RA_ATTR_PROT_MPOINT As String = "MultiPoint"
        Private Const C_RA_ATTR_PROT_NAME As String = "Name"

        Private Const C_RA_NODETOOL As String = "A:Tool"

        Private Const C_RA_NODEFCT As String = "A:Function"
        Private Const C_RA_ATTR_FCT_NAME As String = "Name"
        Private Const C_RA_ATTR_FCT_ADDRESS As String = "Address"

        Private Const C_RA_MULTILANG As String = "A:Name"
        ''' <summary>
        ''' The xml prefix is predefined by XmlNamespaceManager, so this attribute resolves without
        ''' being registered in load.
        ''' </summary>
        Private Const C_RA_ATTR_LANG As String = "xml:lang"

        Private Const C_RA_ISO8 As String = "A:ISO8"


        Private Const C_RA_XID As String = "A:XId"
        Private Const C_RA_RID As String = "A:RId"

        '///////////////////////////////////
        'Variables
        '///////////////////////////////////
        Private lvar_Addresses As New ArrayList
        ''' <summary>
        ''' lvar_Addresses, this list and lvar_EcuFunctions are parallel: position i in each refers
        ''' to the same ECU, so any change to one must be made to all three.
        ''' </summary>
        Private lvar_Names As New ArrayList
        Private lvar_EcuFunctions As New ArrayList
        Public mvar_AddressingUrl As System.Uri
        ''' <summary>
        ''' Defaults kept when the document has no Tool element, or it lacks an Address attribute or
        ''' XId child; &amp;HF1 is 241 and 2000 is decimal.
        ''' </summary>
        Public ToolAddress As Integer = &HF1
        Public ToolCanBroadCastId As Integer = 2000

        '///////////////////////////////////
        'create Proterty
        '///////////////////////////////////
        ReadOnly Property AddressingUrl() As System.Uri
            Get
                Return mvar_AddressingUrl
            End Get
        End Property

        ''' <summary>
        ''' Returns the live list, not a copy; inserting into or removing from it breaks the index
        ''' alignment that Item depends on.
        ''' </summary>
        ReadOnly Property Addresses() As ArrayList
            Get
                Return lvar_Addresses
            End Get
        End Property

        ReadOnly Property Names() As ArrayList
            Get
                Return lvar_Names
            End Get
        End Property

        '///////////////////////////////////
        'create methodes
        '///////////////////////////////////
        Public Function Add(ByVal Ecu As EcuFunction) As EcuFunction

            ' ArrayList.Add returns the appended position (the old Count), so Insert at that index
            ' appends to the other lists while all three have the same length. Duplicate addresses
            ' are accepted, and Item then finds only the earlier one.
            Dim index As Integer
            index = lvar_EcuFunctions.Add(Ecu)
            lvar_Addresses.Insert(index, Ecu.Address)
            lvar_Names.Insert(index, Ecu.Name)

            Return Ecu

        End Function

        ''' <summary>
        ''' Uses the two-argument constructor, so Iso8Address, CanToolId and CanEcuId stay 0 rather
        ''' than the -1 set by the parameterless constructor.
        ''' </summary>
        Public Function Add(ByVal Name As String, ByVal Address As Integer) As EcuFunction

            Dim Ecu As New EcuFunction(Name, Address)
            Dim index As Integer
            index = lvar_EcuFunctions.Add(Ecu)
            lvar_Addresses.Insert(index, Address)
            lvar_Names.Insert(index, Name)

            Return Ecu

        End Function

        Default Public ReadOnly Property Item(ByVal address As Integer) As EcuFunction
            Get
                ' Linear search using Equals on boxed Integers; with addresses {16, 122} stored,
                ' Item(122) finds index 1 and returns that ECU, and Item(5) gets -1 and returns
                ' Nothing.
                Dim index As Integer = lvar_Addresses.IndexOf(address)
                If index <> -1 Then Return CType(lvar_EcuFunctions.Item(index), EcuFunction)
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return lvar_EcuFunctions.GetEnumerator
        End Function

        Public Sub New()
        End Sub

        Public Sub New(ByVal url As System.Uri)
            ' load rethrows any failure, so a bad url makes this constructor throw.
            Me.load(url)
        End Sub

        '///////////////////////////////////
        'load
        '///////////////////////////////////
        Sub load(ByVal url As System.Uri)
            ' The lists are never cleared here, so each call appends to whatever is already
            ' stored, and loading the same document twice duplicates every entry.
            Dim doc As New System.Xml.XmlDocument
            ' With no resolver, the parser is not given a way to fetch external DTDs or entities
            ' the document refers to.
            doc.XmlResolver = Nothing
            Dim nsmgr As New XmlNamespaceManager(doc.NameTable)
            nsmgr.AddNamespace(C_NAMESPACE_PREFIX_ADDR, C_NAMESPACE_URI_ADDR)

            Try
                doc.Load(url.ToString)
                ' Set before the nodes are read, so it stays set even if a later conversion
                ' throws.
                mvar_AddressingUrl = url
                Dim node As XmlNode
                Dim nodes As XmlNodeList
                Dim subnode As XmlNode
                Dim ecu As EcuFunction

                '------------- Tool ----------------
                node = doc.SelectSingleNode("/" & C_RA_NODEROOT & "/" & C_RA_NODETOOL, nsmgr)
                If Not node Is Nothing Then
                    ' CInt turns attribute text such as "16" into 16; non-numeric text throws, and
                    ' the Catch below wraps it.
                    subnode = node.SelectSingleNode("@" & C_RA_ATTR_FCT_ADDRESS)
                    If Not subnode Is Nothing Then
                        ToolAddress = CInt(subnode.Value)
                    End If
                    subnode = node.SelectSingleNode(C_RA_XID, nsmgr)
                    If Not subnode Is Nothing Then
                        ' If XId is empty, text() selects nothing and reading Value throws, which
                        ' ends the whole load.
                        ToolCanBroadCastId = CInt(subnode.SelectSingleNode("text()").Value)
                    End If
                End If

                '----------------------------------
                For Each node In doc.SelectNodes("/" & C_RA_NODEROOT & "/" & C_RA_NODEFCT, nsmgr)
                    ecu = New EcuFunction()

                    subnode = node.SelectSingleNode("@" & C_RA_ATTR_FCT_ADDRESS)
                    ' A Function is added only when it has both an Address and a Name; entries
                    ' missing either are skipped silently.
                    If Not subnode Is Nothing Then

                        ecu.Address = CInt(subnode.Value)
                        subnode = node.SelectSingleNode("@" & C_RA_ATTR_FCT_NAME)
                        If Not subnode Is Nothing Then
                            ecu.Name = (subnode.Value)

                            subnode = node.SelectSingleNode(C_RA_XID, nsmgr)
                            If Not subnode Is Nothing Then
                                ecu.CanToolId = CInt(subnode.SelectSingleNode("text()").Value)
                            End If

                            subnode = node.SelectSingleNode(C_RA_RID, nsmgr)
                            If Not subnode Is Nothing Then
                                ecu.CanEcuId = CInt(subnode.SelectSingleNode("text()").Value)
                            End If

                            subnode = node.SelectSingleNode(C_RA_ISO8, nsmgr)
                            If Not subnode Is Nothing Then
                                ecu.Iso8Address = CInt(subnode.SelectSingleNode("text()").Value)
                            End If

                            Dim multilang As XmlNode
                            ' Each Name child with an xml:lang becomes one description; children
                            ' without the attribute are ignored.
                            For Each multilang In node.SelectNodes(C_RA_MULTILANG, nsmgr)
                                Dim language As XmlNode
                                language = multilang.SelectSingleNode("@" & C_RA_ATTR_LANG, nsmgr)
                                If Not language Is Nothing Then
                                    ' A repeated language within one Function makes Hashtable.Add
                                    ' throw, and the whole load ends there.
                                    ecu.AddDescription(language.Value, multilang.SelectSingleNode("text()").Value)
                                End If
                            Next
                            Add(ecu)
                        End If
                    End If


                Next
                doc = Nothing

            Catch ex As Exception
                ' Only the inner message is kept, and its exception type is lost; functions added
                ' before the failure stay in the lists.
                Throw New Exception("class EcuFunctions : Error when load addressing url (" & url.ToString & ")" & vbCrLf & ex.Message)
            End Try
        End Sub



        '///////////////////////////////////////////////////////////
        'class EcuFunction
        '///////////////////////////////////////////////////////////
    End Class
    Public Class EcuFunction
        Public Address As Integer
        Public Iso8Address As Integer
        Public Name As String
        Public CanToolId As Integer
        Public CanEcuId As Integer
        ''' <summary>
        ''' Keys are language codes and values are description text; each constructor creates it, so
        ''' it is never Nothing.
        ''' </summary>
        Private mvar_description As Hashtable

        Public Sub AddDescription(ByVal language As String, ByVal description As String)
            ' Hashtable.Add throws on a language already present or on a Nothing key.
            mvar_description.Add(language, description)
        End Sub

        ''' <summary>
        ''' With descriptions {"fr" -&gt; "Injection"}, Description("fr") returns "Injection" and
        ''' Description("en") returns Name; an empty table also returns Name.
        ''' </summary>
        Public Function Description(ByVal language As String) As String
            If mvar_description.Count = 0 Then Return Name
            If mvar_description.ContainsKey(language) Then
                Return CStr(mvar_description.Item(language))
            Else
                Return Name
            End If
        End Function

        Public Sub New()
            mvar_description = New Hashtable
            ' -1 marks a value the document did not give, because load sets these fields only when
            ' the matching element exists; the other constructors leave them at 0.
            Me.CanToolId = -1
            Me.CanEcuId = -1
            Me.Address = -1
            Me.Iso8Address = -1
        End Sub

        Public Sub New(ByVal NewAddress As Integer)
            Me.Address = NewAddress
            mvar_description = New Hashtable
        End Sub

        Public Sub New(ByVal NewName As String, ByVal NewAddress As Integer)
            Me.Address = NewAddress
            Me.Name = NewName
            mvar_description = New Hashtable
        End Sub
    End Class
End Class
