' Keeps an XML index of the ECU description files that sit in one folder, and answers queries
' against it. CreateEcuList scans the folder, reads each file's ddt:Target, and writes an "ecus"
' document in which Target summaries are grouped under one Function element per address.
' CheckEcuList compares the index's hrefs with the folder's .xml files to tell whether a rebuild
' is needed. The EcuListUrl setter, or the URL constructor, loads the index into one shared
' XmlDocument, and every Find and Get method queries that document, so a URL must be set before
' any of them is called. Three events report progress while CreateEcuList runs.
Imports System.IO
Imports System.Xml


Public Class d2kEcuList

  ''' <summary>
  ''' Raised from the Finally block of CreateEcuList, so it fires after a normal scan and also when
  ''' the scan throws.
  ''' </summary>
  Public Event RefreshFinished()
  ''' <summary>
  ''' Carries the number of *.xml files that the folder search returned, before the exact-extension
  ''' filter is applied.
  ''' </summary>
  Public Event RefreshStarted(ByVal EcusCount As Int32)
  ''' <summary>
  ''' Carries the 1-based position of the file about to be loaded, so on the last file it equals the
  ''' count sent by RefreshStarted when every file passed the extension filter.
  ''' </summary>
  Public Event RefreshChanged(ByVal EcusRefreshed As Int32)

  ''' <summary>
  ''' These two URIs are bound to the ddt and ds prefixes in CreateEcuList. Every constant below
  ''' that starts with "ddt:" or "ds:" is an XPath name that resolves only through that namespace
  ''' manager.
  ''' </summary>
  Private Const DEF_Xmlns As String = "http://www-diag.jalberex.com/2002/ECU"
  Private Const DEF_XmlScreenSchema As String = "http://www-diag.jalberex.com/2002/screens"
  Private Const DEF_XmlEncoding As String = "UTF-8"

  ' XML Elements and attributes for Ecu file

  Private Const C_XMLNSddt As String = "xmlns:ddt"
  Private Const C_XMLNSScreen As String = "xmlns:ds"

  ''' <summary>
  ''' Used as the processing-instruction target that writes the XML declaration of the index. The
  ''' description files are read through "/xml/ddt:Target", a root element that also has this name.
  ''' </summary>
  Private Const C_ECUrootNode As String = "xml"

  Private Const C_target As String = "ddt:Target"
  Private Const C_Id As String = "Id"
  Private Const C_Name As String = "Name"
  Private Const C_AttrbUpload As String = "upload"

  Private Const C_Function As String = "ddt:Function"
  Private Const C_AttrbFctName As String = "Name"
  Private Const C_AttrbFctAddress As String = "Address"
  Private Const C_AttrbValue As String = "Value"

  Private Const C_Langue As String = "ddt:Language"
  Private Const C_AttribLangueReference As String = "Reference"
  Private Const C_AttribLangueName As String = "Name"
  Private Const C_AttribLangueCode As String = "Code"

  Private Const C_Requests As String = "ddt:Requests"
  Private Const C_Endian As String = "Endian"
  Private Const C_Little As String = "Little"
  Private Const C_Big As String = "Big"
  Private Const C_Datas As String = "ddt:Datas"
  Private Const C_Devices As String = "ddt:Devices"
  Private Const C_Categories As String = "ds:Categories"

  Private Const C_AutoIdents As String = "ddt:AutoIdents"

  ' XML Elements and attributes for BODY section

  Private Const C_ParamDateOfficialisation As String = "ddt:DateOfficialisation"
  Private Const C_ParamTypePanne As String = "ddt:Failures"
  Private Const C_ParamAttribTypePanneName As String = "Name"
  Private Const C_ParamAttribTypePanneId As String = "Id"
  Private Const C_ParamReprogrammable As String = "ddt:Boot"
  Private Const C_ParamReprogAttrbName As String = "Name" 'MRQ9 : "UCH", MRQ10 : "CF21"

  Private Const C_ParamAddress As String = "Address"

  Private Const C_ParamCAN As String = "ddt:CAN"
  Private Const C_ParamSendId As String = "ddt:SendId"
  Private Const C_ParamReceiveId As String = "ddt:ReceiveId"
  Private Const C_ParamCANId As String = "CANId"
  Private Const C_ParamAttribCANIdValue As String = "Value"
  Private Const C_ParamAttribCANIdExtended As String = "Extended"


  Private Const C_ParamK As String = "ddt:K"
  Private Const C_ParamL As String = "ddt:L"
  Private Const C_ParamKWP As String = "ddt:KWP"
  Private Const C_ParamISO8 As String = "ddt:ISO8"
  Private Const C_ParamProtocol As String = "Protocol"

  Private Const C_ParamInitMode As String = "InitMode"
  Private Const C_ParamInitModeName As String = "Name" 'Attribute A,B
  Private Const C_ParamMultipoint As String = "Multipoint"
  Private Const C_ParamDescription As String = "ddt:Description"

  Private Const C_ParamKey1 As String = "ddt:KW1"
  Private Const C_ParamKey2 As String = "ddt:KW2"
  Private Const C_ParamKW2_ As String = "ddt:KW2_"
  Private Const C_ParamBaudRate As String = "BaudRate"
  Private Const C_ParamFastInit As String = "FastInit"
  Private Const C_ParamInterByteDelay As String = "ddt:InterByte"
  Private Const C_ParamFirstRequestDelay As String = "ddt:FirstRequest"
  Private Const C_ParamReplyToRequestDelay As String = "ddt:ReplyToRequest"
  Private Const C_ParamTesterPresentDelay As String = "ddt:TesterPresent"
  Private Const C_ParamRequestToReplyTimeout As String = "ddt:RequestToReply"
  Private Const C_ParamErrorDelay As String = "ddt:OnError"

  Private Const C_ParamLittleEndian As String = "ddt:Requests"
  Private Const C_ParamAtribLittleEndian As String = "Endian"
  Private Const C_ParamAttrbDelay As String = "Delay"
  Private Const C_ParamAttrbValue As String = "Value"
  Private Const C_ParamAttrbTimeout As String = "Timeout"

  Private Const DEF_ParamInitMode As Long = 2
  Private Const DEF_ParamMultiPoint As Boolean = True
  Private Const DEF_Paramkey1 As Long = &HD0
  Private Const DEF_Paramkey2 As Long = &H8F
  Private Const DEF_ParamBaudRate As Long = 10400
  Private Const DEF_ParamInterByteDelay As Long = 0
  Private Const DEF_ParamKW2Delay As Long = 25
  Private Const DEF_ParamFirstRequestDelay As Long = 20
  Private Const DEF_ParamReplyToRequestDelay As Long = 5
  Private Const DEF_ParamTesterPresentDelay As Long = 3000
  Private Const DEF_ParamKW2Timeout As Long = 300
  Private Const DEF_ParamRequestToReplyTimeout As Long = 300
  Private Const DEF_ParamErrorDelay As Long = 300
  Private Const DEF_ParamLittleEndian As Boolean = False
  Private Const DEF_ParamReprogrammable As String = "" ' Std "MRQ9"
  Private Const DEF_ParamCanXId As Long = -1
  Private Const DEF_ParamCanRId As Long = -1
  Private Const DEF_ParamTypePanneId As Long = 0
  Private Const DEF_ParamTypePanneLibelle As String = "Ne contient pas de pannes"
  ' For access to ecu database
  Private Const C_DataData As String = "ddt:Data"
  Private Const C_DataName As String = "Name" ' attribute
  Private Const C_DataBits As String = "ddt:Bits"
  Private Const C_DataBytes As String = "ddt:Bytes"
  Private Const C_DataNumberBits As String = "count"
  Private Const C_DataSign As String = "signed"
  Private Const C_DataAscii As String = "ascii"
  Private Const C_DataNumeric As String = "ddt:Numeric"
  Private Const C_DataScaled As String = "ddt:Scaled"
  Private Const C_DataUnit As String = "Unit"
  Private Const C_DataCoeffA As String = "Step"
  Private Const C_DataCoeffB As String = "Offset"
  Private Const C_DataCoeffC As String = "DivideBy"
  Private Const C_DataFormat As String = "Format"
  Private Const C_DataFormatBinaire As String = "bin"
  Private Const C_DataMnemo As String = "ddt:Mnemonic"
  Private Const C_DataComment As String = "ddt:Comment"
  Private Const C_DataFiche As String = "ddt:Description"
  Private Const C_DataList As String = "ddt:List"
  Private Const C_DataListItem As String = "ddt:Item"
  Private Const C_DataListValue As String = "Value"
  Private Const C_DataListLabel As String = "Text"
  Private Const C_DataListInfo As String = "ddt:Info"

  ' Default values for data
  Private Const DEF_DataDataName As String = ""
  Private Const DEF_DataNumberBits As Long = 8
  Private Const DEF_DataNoNumberBytes As Long = 1
  Private Const DEF_DataNumeric As Boolean = True
  Private Const DEF_DataOffset As Long = 0
  Private Const DEF_Datafirstbyte As Long = 1
  Private Const DEF_DataListe As Boolean = False
  Private Const DEF_DataUnit As String = ""
  Private Const DEF_DataSigne As Boolean = False
  Private Const DEF_DataCoeffA As Double = 1
  Private Const DEF_DataCoeffB As Double = 0
  Private Const DEF_DataCoeffC As Double = 1
  Private Const DEF_DataDataFormat As String = ""
  Private Const DEF_DataAscii As Boolean = False
  Private Const DEF_DataMnemo As String = ""
  Private Const DEF_DataDescription As String = ""
  Private Const DEF_DataFiche As String = ""


  ' For access to Requests database
  Private Const C_ReqRequest As String = "ddt:Request"
  Private Const C_ReqName As String = "Name"
  Private Const C_ReqDossierMaintenabilite As String = "ddt:DossierMaintenabilite"

  Private Const C_ReqManuelSend As String = "ddt:ManuelSend"
  Private Const C_ReqDenyAccess As String = "ddt:DenyAccess"
  Private Const C_ReqAccesTous As String = "ddt:NoSDS"

  Private Const C_ReqAccesUsine As String = "ddt:Plant"
  Private Const C_ReqAccesApresVente As String = "ddt:AfterSales"
  Private Const C_ReqAccesEtudes As String = "ddt:Engineering"
  Private Const C_ReqAccesConstructeur As String = "ddt:Supplier"

  Private Const C_ReqSent As String = "ddt:Sent"
  Private Const C_ReqLgVariable As String = "VariableLength"
  Private Const C_ReqReceived As String = "ddt:Received"
  Private Const C_ReqLengthDatas As String = "MinBytes"

  Private Const C_ReqShiftBytesCount As String = "ShiftBytesCount"
  Private Const C_ReqComment As String = "ddt:Comment"
  Private Const C_ReqSentBytes As String = "ddt:SentBytes"
  Private Const C_ReqReplyBytes As String = "ddt:ReplyBytes"
  Private Const C_ReqPositions As String = "ddt:Positions"
  Private Const C_ReqDataPosition As String = "ddt:DataItem"
  Private Const C_ReqDataParam As String = "Param"
  Private Const C_ReqDataDataName As String = "Name"
  Private Const C_ReqDataRequestName As String = "RequestName"
  Private Const C_ReqDataStartOctet As String = "FirstByte"
  Private Const C_ReqDataStartBit As String = "BitOffset"
  Private Const C_ReqDataRef As String = "Ref"
  Private Const C_ReqDataEndian As String = "Endian"
  Private Const C_ReqDataLittle As String = "Little"
  Private Const C_ReqDataBig As String = "Big"

  ' Default values for requests
  Private Const DEF_ReqRequestName As String = ""
  Private Const DEF_ReqLengthDatas As Long = 1
  Private Const DEF_ReqShiftBytesCount As Long = 0
  Private Const DEF_ReqManuelSend As Boolean = False
  Private Const DEF_ReqLgVariable As Boolean = False
  Private Const DEF_ReqAccesTous As Boolean = True
  Private Const DEF_ReqAccesUsine As Boolean = True
  Private Const DEF_ReqAccesApresVente As Boolean = True
  Private Const DEF_ReqAccesEtudes As Boolean = True
  Private Const DEF_ReqAccesConstructeur As Boolean = True
  Private Const DEF_ReqDossierMaintenabilite As Boolean = False
  Private Const DEF_ReqCommentaire As String = ""
  Private Const DEF_ReqDataStartOctet As Long = 1
  Private Const DEF_ReqDataStartBit As Long = 0 'bit first selected 0 to 7
  Private Const DEF_ReqDataLittleEndian As Boolean = False
  Private Const DEF_ReqDataParam As Boolean = False
  Private Const DEF_ReqDataDonneeRef As Boolean = False

  ' For access to devices database

  Private Const C_DevDevice As String = "ddt:Device"
  Private Const C_DevName As String = "Name"
  Private Const C_DevMnemonique As String = "ddt:Mnemonic"
  Private Const C_DevType As String = "Type"
  Private Const C_DevDTC As String = "DTC"
  Private Const C_DevOBD As String = "OBD"
  Private Const C_DevRequest As String = "FreezeFrame"
  Private Const C_DevDatas As String = "DeviceDatas"
  Private Const C_DevDataData As String = "ddt:DeviceData"
  Private Const C_DevDataName As String = "Name"
  Private Const C_DevDataFailureFlag As String = "FailureFlag"

  ' Default values for devices
  Private Const DEF_DevDTC As Long = 0
  Private Const DEF_DevOBD As Long = 0
  Private Const DEF_DevType As Long = 1
  Private Const DEF_DevTypeName As String = "Entrée"
  Private Const DEF_DevMnemonique As String = ""


  ' For access to screens database

  Private Const C_ScrCategory As String = "ds:Category"
  Private Const C_ScrCatName As String = "Name"
  Private Const C_ScrCatScreens As String = "Screens"
  Private Const C_ScrScreen As String = "ds:Screen"
  Private Const C_ScrName As String = "Name"
  Private Const C_ScrInitId As String = "InitId"
  Private Const C_ScrWindowState As String = "WindowState"
  Private Const C_ScrHeight As String = "Height"
  Private Const C_ScrWidth As String = "Width"
  Private Const C_ScrScreenColor As String = "Color"
  Private Const C_ScrMessage As String = "Message"
  Private Const C_ScrDisplay As String = "Display"
  Private Const C_ScrInput As String = "Input"

  Private Const C_ScrDataName As String = "DataName"
  Private Const C_ScrRequestName As String = "RequestName"
  Private Const C_ScrColor As String = "Color"
  Private Const C_ScrCaptionWidth As String = "Width"

  Private Const C_ScrFont As String = "Font"
  Private Const C_ScrFontBold As String = "Bold"
  Private Const C_ScrFontColor As String = "Color" ' Element ou attribut
  Private Const C_ScrFontItalic As String = "Italic"
  Private Const C_ScrFontName As String = "Name"
  Private Const C_ScrFontSize As String = "Size"
  Private Const C_ScrRectangle As String = "Rectangle"
  Private Const C_ScrRecWidth As String = "Width"
  Private Const C_ScrRecHeight As String = "Height"
  Private Const C_ScrRecTop As String = "Top"
  Private Const C_ScrRecLeft As String = "Left"
  Private Const C_ScrTypeDisplay As String = "TypeDisplay"
  Private Const C_ScrRanges As String = "Ranges"
  Private Const C_ScrData As String = "DisplayData"
  Private Const C_ScrExtraData As String = "ExtraData"

  ' For xml Ecu file
  Private Const C_EL_ROOT As String = "ecus"
  Private Const C_EL_ROOTAUTO_A As String = "autoCheck"
  Private Const C_EL_COMMENT As String = "Comment"
  Private Const C_EL_DATE As String = "Date"
  Private Const C_EL_PROJECTS As String = "Projects"

  Private Const C_EL_FUNCTION As String = "Function"
  Private Const C_EL_FCT_NAME_A As String = "Name"
  Private Const C_EL_FCT_ADDR_A As String = "Address"

  Private Const C_EL_TARGET As String = "Target"
  Private Const C_EL_TGT_NAME_A As String = "Name"
  Private Const C_EL_TGT_UPLOAD_A As String = "upload"
  Private Const C_EL_TGT_HREF_A As String = "href"
  Private Const C_EL_TGT_EMAIL_A As String = "email"
  Private Const C_EL_TGT_DESC As String = "Description"
  Private Const C_EL_TGT_PROT As String = "Protocol"
  Private Const C_EL_TGT_PROJ As String = "Projects"
  Private Const C_EL_TGT_OFFD As String = "DateOfficialisation"
  Private Const C_EL_TGT_AUTOIDENTS As String = "AutoIdents"
  ''' <summary>
  ''' FindTargetByIdentification compares these AutoIdent attributes in different ways: DiagVersion
  ''' as a number, Supplier as an exact string, and Soft and Version as hexadecimal numbers when it
  ''' ranks candidates.
  ''' </summary>
  Private Const C_EL_TGT_AUTOI As String = "AutoIdent"
  Private Const C_EL_TGT_AUTOI_DIAG_A As String = "DiagVersion"
  Private Const C_EL_TGT_AUTOI_SUPP_A As String = "Supplier"
  Private Const C_EL_TGT_AUTOI_SOFT_A As String = "Soft"
  Private Const C_EL_TGT_AUTOI_VERS_A As String = "Version"
  Private Const C_EL_TGT_STAT As String = "Statistic"

  Private Const C_EL_TGT_GENERIC As String = "genericFrame"

  ' private variables

  Private odocEcuList As XmlDocument
  Private mvar_url As Uri

  ' Function : CheckEcuList
  ' Purpose : checks whether data array is coherent with current ecu list ; bad coherency would force to create data array from scratch
  Public Function CheckEcuList(ByVal ecuListUrl As Uri) As Boolean
    Dim ret As Boolean = True
    Dim odir As DirectoryInfo
    Dim ofil As FileInfo
    Dim colEcus As Collection
    Dim lTotalEcus As Long
    Dim bError As Boolean
    Dim odocServer As XmlDocument
    Dim oNode As XmlNode
    Dim vTmp As Object

    If ecuListUrl.Scheme = Uri.UriSchemeFile Then
      If File.Exists(ecuListUrl.LocalPath) Then
        odocServer = New XmlDocument
        ' With no resolver, loading does not fetch external resources such as a DTD.
        odocServer.XmlResolver = Nothing
        Try
          odocServer.Load(ecuListUrl.ToString)

          ' get list of all xmlfiles
          colEcus = New Collection
          ' The path has no prefix, so it matches the unprefixed Target elements that
          ' CreateEcuList writes. Hrefs become Collection keys. A duplicate key makes Add throw,
          ' the outer Catch handles it, and the result is False.
          For Each oNode In odocServer.SelectNodes("//Target/@href")
            colEcus.Add(oNode.Value, oNode.Value)
          Next

          ' count the number of xmlfiles
          lTotalEcus = 0
          bError = False

          odir = New DirectoryInfo(Path.GetDirectoryName(ecuListUrl.LocalPath))
          For Each ofil In odir.GetFiles
            ' The index file shares the folder, so it is excluded here by a case-insensitive name
            ' comparison. Otherwise it would be counted as a missing ECU file.
            If Not LCase(ofil.Name) = LCase(Path.GetFileName(ecuListUrl.LocalPath)) Then
              ' A file is counted only when its Extension equals ".xml".
              If ofil.Extension = ".xml" Then
                lTotalEcus = lTotalEcus + 1
                Try
                  ' Looking up a missing key throws. The exception is used as a "not in the list"
                  ' test, and the flag is set.
                  vTmp = colEcus(ofil.Name)
                Catch e As Exception
                  ' name not found in collection
                  bError = True
                End Try
              End If
            End If
          Next

          ' Both tests are needed. bError catches folder files that are absent from the index, and
          ' the count catches index entries that have no file. Example: hrefs a.xml and b.xml
          ' against the folder a.xml and c.xml sets bError. Hrefs a.xml and b.xml against the
          ' folder a.xml gives a count of 1 against 2.
          If bError Or (colEcus.Count <> lTotalEcus) Then
            ret = False
          End If
        Catch e As Exception
          ' file load error
          ret = False
        End Try
      Else
        ret = False
      End If
    Else
      ret = False
    End If

    CheckEcuList = ret
  End Function

  ' Function : CreateEcuList
  ' Purpose :
  '           scan local ecu folder's xml files (except autocheck file) and fill ecudb with :
  '           "/ecus/Function/Target"
  '
  ' attributes :
  ' target name, upload, and date of officialisation are corresponding to data from target file
  '
  ' target href, i.e. reference to xml file name, corresponds to real file name even if target name is different
  ' this is default behavior of every formatter tool
  ' but it also allows to process ecu file names in case name in xml file is not the actual file name
  '
  Public Sub CreateEcuList(ByVal ecuListUrl As Uri)
    Dim odocEcu As XmlDocument
    Dim odirEcus As DirectoryInfo
    Dim ofilEcu As FileInfo
    Dim odoc As XmlDocument
    Dim oEltRoot As XmlElement
    Dim oEltFct As XmlElement
    Dim oEltFct2 As XmlElement
    Dim oEltTarget As XmlElement
    Dim oEltTarget2 As XmlElement
    Dim lTotalEcus As Long
    Dim vName As String
    Dim lAddr As Long
    Dim strLog As String
    Dim sFunctionName As String
    Dim oElt As XmlElement
    Dim oEltProjects As XmlElement

    Try
      Dim oNode As XmlNode
      Dim j As Integer
      Dim oNsmgr As XmlNamespaceManager

      ' Builds a new document in memory and does not touch odocEcuList. After a rebuild, the Find
      ' methods still see the old content until EcuListUrl is set again.
      odocEcu = New XmlDocument
      ' Keeps the explicit CrLf text nodes added below when the document is saved, so the saved
      ' index has one element per line.
      odocEcu.PreserveWhitespace = True

      ' XML file initialization
      oNode = odocEcu.CreateProcessingInstruction(C_ECUrootNode, "version=""1.0"" encoding=""" & DEF_XmlEncoding & """")
      odocEcu.InsertBefore(oNode, Nothing)
      oNode = odocEcu.CreateProcessingInstruction("xml-stylesheet", "type=""text/xsl"" href=""/DDT2000Data/eculist.xsl""")
      odocEcu.InsertBefore(oNode, Nothing)
      oEltRoot = odocEcu.CreateElement(C_EL_ROOT)
      odocEcu.InsertBefore(oEltRoot, Nothing)
      oEltRoot.SetAttribute(C_EL_ROOTAUTO_A, "0")
      oEltRoot.AppendChild(odocEcu.CreateTextNode(vbCrLf))
      oElt = oEltRoot.AppendChild(odocEcu.CreateElement(C_EL_COMMENT))
      ' The comment text records the folder taken from the URI string form, not from the local
      ' path used for scanning.
      oElt.AppendChild(odocEcu.CreateTextNode("Local folder : " & Path.GetDirectoryName(ecuListUrl.ToString)))
      oEltRoot.AppendChild(odocEcu.CreateTextNode(vbCrLf))
      oElt = oEltRoot.AppendChild(odocEcu.CreateElement(C_EL_DATE))
      oElt.AppendChild(odocEcu.CreateTextNode(Date.Now.ToString))
      oEltRoot.AppendChild(odocEcu.CreateTextNode(vbCrLf))
      ' The Projects element is created empty, and no Target written below gets a Projects child.
      oEltProjects = oEltRoot.AppendChild(odocEcu.CreateElement(C_EL_PROJECTS))
      oEltRoot.AppendChild(odocEcu.CreateTextNode(vbCrLf))

      ' get the new list of modules
      lTotalEcus = 0
      odirEcus = New DirectoryInfo(Path.GetDirectoryName(ecuListUrl.LocalPath))
      ' The same search is run again for the loop, so files added in between can make the two
      ' counts differ.
      RaiseEvent RefreshStarted(odirEcus.GetFiles("*.xml").Length)

      j = 0
      ' On Windows a three-letter search pattern can also return longer extensions that begin with
      ' .xml. The Extension test keeps only exact .xml files, and the index file itself is not
      ' skipped here.
      For Each ofilEcu In odirEcus.GetFiles("*.xml")
        If ofilEcu.Extension = ".xml" Then

          odoc = New XmlDocument
          odoc.XmlResolver = Nothing
          j = j + 1
          RaiseEvent RefreshChanged(j)
          ' Each file has its own Try block. A malformed file, or one missing a required
          ' attribute, only adds a line to strLog, and the scan goes on.
          Try

            odoc.Load(ofilEcu.FullName)


            ' A new namespace manager is built over each document's own NameTable. This binds ddt
            ' and ds so that the prefixed constants resolve in that document.
            oNsmgr = New XmlNamespaceManager(odoc.NameTable)
            oNsmgr.AddNamespace("ddt", DEF_Xmlns)
            oNsmgr.AddNamespace("ds", DEF_XmlScreenSchema)


            ' get target element from xmlfile
            oEltTarget = odoc.SelectSingleNode("/xml/ddt:Target", oNsmgr)
            If Not oEltTarget Is Nothing Then
              ' get target name
              vName = ""
              ' A missing Name attribute makes SelectSingleNode return Nothing, so .Value throws.
              ' The per-file Catch then drops the file. The same holds for the two Function
              ' attributes read below.
              vName = oEltTarget.SelectSingleNode("@Name").Value

              ' get main infos about function
              lAddr = 0
              ' CLng normalizes the address, and CStr writes it back in decimal, so "07" and "7"
              ' share one Function key. A non-numeric value throws, and the file is skipped.
              lAddr = CLng(oEltTarget.SelectSingleNode("ddt:Function/@Address", oNsmgr).Value)
              sFunctionName = ""
              sFunctionName = oEltTarget.SelectSingleNode("ddt:Function/@Name", oNsmgr).Value

              Err.Clear()

              ' find function with specific startaddress in ecuList
              oEltFct = oEltRoot.SelectSingleNode("Function[@Address = '" & CStr(lAddr) & "']")
              If oEltFct Is Nothing Then
                ' need to create function element
                oEltRoot.AppendChild(odocEcu.CreateTextNode(vbCrLf))

                oEltFct2 = Nothing

                ' With a Nothing reference, InsertBefore appends, so each new Function goes after
                ' Projects and after the Functions already created.
                oEltFct = CType(oEltRoot.InsertBefore(odocEcu.CreateElement(C_EL_FUNCTION), oEltFct2), XmlElement)
                oEltFct.SetAttribute(C_EL_FCT_NAME_A, sFunctionName)
                oEltFct.SetAttribute(C_EL_FCT_ADDR_A, CStr(lAddr))
                oEltFct.AppendChild(odocEcu.CreateTextNode(vbCrLf))
              End If

              ' complete target element with requested information from xml file
              oEltTarget2 = CType(oEltFct.AppendChild(odocEcu.CreateElement(C_EL_TARGET)), XmlElement)

              With oEltTarget2
                .SetAttribute(C_EL_TGT_NAME_A, vName)
                ' The href is the real file name, not the Target name. CheckEcuList compares this
                ' value against the folder, and callers use it to open the file.
                .SetAttribute(C_EL_TGT_HREF_A, ofilEcu.Name)

                ' copy "date of officialisation" element if exists
                If Not oEltTarget.SelectSingleNode(C_ParamDateOfficialisation, oNsmgr) Is Nothing Then
                  ' CopyNode rebuilds the element by LocalName without a namespace, so
                  ' ddt:DateOfficialisation is stored as DateOfficialisation. That is the name
                  ' GetTargetOfficialisation reads, and the same applies to Description and
                  ' AutoIdents.
                  .AppendChild(CopyNode(odocEcu, oEltTarget.SelectSingleNode(C_ParamDateOfficialisation, oNsmgr).CloneNode(True)))
                End If

                ' copy "description element if exists
                If Not oEltTarget.SelectSingleNode(C_ParamDescription, oNsmgr) Is Nothing Then
                  .AppendChild(CopyNode(odocEcu, oEltTarget.SelectSingleNode(C_ParamDescription, oNsmgr).CloneNode(True)))
                End If


                ' copy "AutoIdent element if exists
                If Not oEltTarget.SelectSingleNode(C_AutoIdents, oNsmgr) Is Nothing Then
                  .AppendChild(CopyNode(odocEcu, oEltTarget.SelectSingleNode(C_AutoIdents, oNsmgr).CloneNode(True)))
                End If

                ' copy "Protocol" element : must be rebuild
                With .AppendChild(odocEcu.CreateElement(C_ParamProtocol))
                  .AppendChild(odocEcu.CreateTextNode(DetecteProtocol(oEltTarget, oNsmgr)))
                End With

                ' init what needs to be
                Err.Clear()
              End With

              ' Adds a line break after each Target, inside its Function.
              oEltFct.AppendChild(odocEcu.CreateTextNode(vbCrLf))

            Else
              strLog = strLog & ControlChars.CrLf & "  xml file without target definition"
            End If

          Catch e As Exception
            strLog = strLog & "Invalid xml file" & ofilEcu.Name & ControlChars.CrLf & "reason : " & e.Message
          End Try

          odoc = Nothing
        End If

        lTotalEcus = lTotalEcus + 1

      Next

    Catch e As Exception
      ' bad url or unreadable folder: the list file is left as it was
      Throw
    Finally
      ' Runs on success and also before the exception is rethrown, so listeners can always close
      ' their progress display.
      RaiseEvent RefreshFinished()
    End Try

    ' save to xml file
    odocEcu.Save(ecuListUrl.LocalPath)

  End Sub

  ' Method : CopyNode
  ' Task : Copy node recursively from one XML doc to another
  Private Function CopyNode(ByVal destOdoc As XmlDocument, ByVal SrcNode As XmlNode) As XmlNode
    Dim destNode As XmlElement

    ' The element is created from the LocalName with no namespace, so the copy drops both the
    ' prefix and the namespace. The readers rely on this when they query unprefixed names.
    destNode = destOdoc.CreateElement(SrcNode.LocalName)
    Dim oAttr As XmlAttribute

    ' Attributes are also set by LocalName. Two attributes with the same local name in different
    ' namespaces collapse into one, and the last one wins.
    For Each oAttr In SrcNode.Attributes
      destNode.SetAttribute(oAttr.LocalName, oAttr.Value)
    Next

    Dim oNode As XmlNode
    For Each oNode In SrcNode.ChildNodes
      ' Only CDATA, element and text children are copied. Comments, processing instructions and
      ' whitespace nodes of the source are dropped.
      Select Case oNode.NodeType
        Case XmlNodeType.CDATA
          destNode.AppendChild(destOdoc.CreateCDataSection(oNode.Value))
        Case XmlNodeType.Element
          destNode.AppendChild(CopyNode(destOdoc, oNode))
        Case XmlNodeType.Text
          destNode.AppendChild(destOdoc.CreateTextNode(oNode.Value))
      End Select
    Next

    CopyNode = destNode
  End Function

  ''' <summary>
  ''' Turns the transport elements of a ddt:Target into one of seven labels. Example: ddt:K/ddt:KWP
  ''' with Multipoint="1" and no ddt:ISO8 under KWP gives "KWP2000 FastInit MultiPoint".
  ''' </summary>
  Private Function DetecteProtocol(ByVal oElt As XmlElement, ByVal nsmgr As XmlNamespaceManager) As String
    ' From here on, a line that fails is skipped and execution continues with the next statement,
    ' so a missing attribute or an unexpected node type does not stop the index build.
    On Error Resume Next
    Dim sResult As String
    Dim lMultipoint As Long

    Dim eltCAN As XmlElement = oElt.SelectSingleNode(C_ParamCAN, nsmgr)

    ' CAN is tested first, so a Target that has both ddt:CAN and ddt:K is labelled as CAN.
    If eltCAN Is Nothing Then
      Dim eltK As XmlElement = oElt.SelectSingleNode(C_ParamK, nsmgr)
      If eltK Is Nothing Then
        sResult = "Unknown protocol"
      Else
        ' ISO8
        If Not eltK.SelectSingleNode(C_ParamISO8, nsmgr) Is Nothing Then
          sResult = "ISO8"
        Else
          Dim eltKWP As XmlElement = eltK.SelectSingleNode(C_ParamKWP, nsmgr)
          If Not eltKWP Is Nothing Then
            ' lMultipoint is set first so that, if the next line fails on a missing Multipoint
            ' attribute, it stays 0 and the result reads as mono point or Type I.
            lMultipoint = 0
            lMultipoint = CLng(eltKWP.SelectSingleNode("@" & C_ParamMultipoint).Value)
            ' ddt:ISO8 under ddt:KWP selects the 5-baud labels and its absence selects the
            ' fast-init labels. Any non-zero Multipoint value counts as multipoint.
            If Not eltKWP.SelectSingleNode(C_ParamISO8, nsmgr) Is Nothing Then
              ' ISO9141
              If lMultipoint = 0 Then
                sResult = "KWP2000 Init 5 Baud Type I"
              Else
                sResult = "KWP2000 Init 5 Baud Type I and II"
              End If
            Else
              ' KWP2000
              If lMultipoint = 0 Then
                sResult = "KWP2000 FastInit MonoPoint"
              Else
                sResult = "KWP2000 FastInit MultiPoint"
              End If
            End If
          Else
            sResult = "Unknown protocol"
          End If
        End If
      End If

      Return sResult

    Else ' can message
      ' The presence of ddt:SendId under ddt:CAN is the only thing that separates the two CAN
      ' labels.
      If eltCAN.SelectSingleNode(C_ParamSendId, nsmgr) Is Nothing Then
        Return "CAN Messaging"
      Else
        Return "DiagOnCAN"
      End If
    End If

  End Function


  ''' <summary>
  ''' Leaves the index unloaded, so EcuListUrl must be set before any query.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Loads the index at once through the property setter, so a bad URL or an unreadable file throws
  ''' from the constructor.
  ''' </summary>
  Public Sub New(ByVal url As Uri)
    EcuListUrl = url
  End Sub


  ''' <summary>
  ''' Every assignment reloads the document from the URL, even when the value is unchanged. If Load
  ''' throws, mvar_url already holds the new value and odocEcuList is a new, empty document.
  ''' </summary>
  Public Property EcuListUrl() As Uri

    Get
      Return mvar_url
    End Get
    Set(ByVal Value As Uri)
      mvar_url = Value
      odocEcuList = New XmlDocument
      odocEcuList.XmlResolver = Nothing
      odocEcuList.Load(mvar_url.ToString)

    End Set

  End Property


  ''' <summary>
  ''' Returns the live document that the Find methods query, so a caller's edits change their
  ''' results. This class never saves those edits.
  ''' </summary>
  Public ReadOnly Property Document() As XmlDocument
    Get
      Return odocEcuList
    End Get
  End Property

  ' name : RootNode
  ' target : returns /ecus node from loaded xml file
  Public ReadOnly Property RootNode() As XmlNode
    Get
      ' Returns Nothing when the loaded document's root element is not named ecus.
      RootNode = odocEcuList.SelectSingleNode("/" & C_EL_ROOT)
    End Get
  End Property

  ' Function : FindTargetByIdentification
  ' Task : find best matched node by ident
  ' 1 - find sup and app targets as best match
  ' 2 - choose highest vers under, or lowest vers above
  Public Function FindTargetByIdentification(ByVal Address As Int32, _
    ByVal Diagnostic As Int32, ByVal Supplier As String, _
    ByVal Application As String, ByVal Version As String, _
    ByRef ExactIdDiag As Int32, ByRef ExactIdSupp As String, _
    ByRef ExactIdAppl As String, ByRef ExactIdVers As String) As XmlElement

    Dim lRequestedAppl As Long
    Dim lRequestedVersion As Long
    Dim vDiag As Long
    Dim vSupp As String
    Dim vAppl As Long

    Dim oEltTarget As XmlElement = Nothing

    ' The outputs start as a copy of the request. They are overwritten only when a match is taken
    ' from an AutoIdent element, so a perfect match, a single Target without AutoIdent, or a
    ' Nothing result leaves them equal to the inputs.
    ExactIdDiag = Diagnostic
    ExactIdSupp = Supplier
    ExactIdAppl = Application
    ExactIdVers = Version


    ' number(@Address) compared with a string literal converts the literal to a number, so an
    ' Address stored as "07" still matches a request for 7.
    Dim oEltFunction As XmlElement = odocEcuList.SelectSingleNode("/" & C_EL_ROOT & "/" & C_EL_FUNCTION & "[number(@" & C_EL_FCT_ADDR_A & ") = """ & CStr(Address) & """]")

    If Not oEltFunction Is Nothing Then
      ' look for perfect match

      Dim oEltTargetPerfect As XmlElement = oEltFunction.SelectSingleNode(C_EL_TARGET & "[" & C_EL_TGT_AUTOIDENTS _
      & "/" & C_EL_TGT_AUTOI & "[(number(@" & C_EL_TGT_AUTOI_DIAG_A & ") = """ & CStr(Diagnostic) & """) and " _
      & "(@" & C_EL_TGT_AUTOI_SUPP_A & " = """ & Supplier & """) and " _
      & "(@" & C_EL_TGT_AUTOI_SOFT_A & " = """ & Application & """) and " _
      & "(@" & C_EL_TGT_AUTOI_VERS_A & " = """ & Version & """)" _
      & "]]")

      If Not oEltTargetPerfect Is Nothing Then
        Return oEltTargetPerfect
      Else

        ' convert application and version to integers
        lRequestedAppl = CLng(Val("&h" & Application & "&"))
        lRequestedVersion = CLng(Val("&h" & Version & "&"))

        ' if no perfect match, need to find closest one
        Dim oListTarget As XmlNodeList = oEltFunction.SelectNodes(C_EL_TARGET)
        Dim oListTargetAutoId As XmlNodeList = oEltFunction.SelectNodes(C_EL_TARGET & "/" & C_EL_TGT_AUTOIDENTS & "/" & C_EL_TGT_AUTOI)

        ' With a single Target, that Target is returned whatever its identifiers are. Its first
        ' AutoIdent, if it has one, supplies the outputs.
        If oListTarget.Count = 1 Then
          ' only one target for this function : take it
          Dim oNodeAutoId As XmlNode = oListTarget.Item(0).SelectSingleNode(C_EL_TGT_AUTOIDENTS & "/" & C_EL_TGT_AUTOI)
          If Not oNodeAutoId Is Nothing Then
            With oNodeAutoId
              ExactIdDiag = CInt(CLng(.SelectSingleNode("@" & C_EL_TGT_AUTOI_DIAG_A).Value))
              ExactIdSupp = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
              ExactIdAppl = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value
              ExactIdVers = .SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value
            End With
          End If
          Return CType(oListTarget.Item(0), XmlElement)


        ElseIf oListTarget.Count > 1 Then
          ' more than one target
          ' first : find diag, supp and app matched targets
          Dim oEltCur As XmlElement
          Dim lVersionCur As Long

          ' initialize for retaining the highest version under
          Dim oEltRetainedUnder As XmlElement = Nothing
          Dim lVersionRetainedUnder As Long

          ' initialize for retaining the lowest version above
          Dim oEltRetainedAbove As XmlElement = Nothing
          Dim lVersionRetainedAbove As Long

          ' The loop walks the AutoIdents of every Target of the Function, so a Target with
          ' several AutoIdents can be chosen through any of them. ParentNode.ParentNode climbs
          ' from AutoIdent through AutoIdents to Target. When versions tie, the strict comparisons
          ' keep the first one in document order.
          For Each oEltCur In oListTargetAutoId

            ' retrieve version, supp and app
            With oEltCur
              vDiag = CLng(.SelectSingleNode("@" & C_EL_TGT_AUTOI_DIAG_A).Value)
              vSupp = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
              vAppl = CLng(Val("&h" & .SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value & "&"))
              lVersionCur = CLng(Val("&h" & .SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value & "&"))
            End With

            ' Only AutoIdents with the same diagnostic, supplier and application are ranked. A
            ' version numerically equal to the requested one (e.g. "020a" for "020A") ranks as the
            ' highest under. Example: a requested version 0205 with candidates 0203, 0204 and 0210
            ' keeps 0204 as under and 0210 as above.
            If (vDiag = Diagnostic And vSupp = Supplier And vAppl = lRequestedAppl) Then

              ' cope with highest version under (or equal)
              If lVersionCur <= lRequestedVersion Then
                If oEltRetainedUnder Is Nothing Then
                  ' first object under
                  lVersionRetainedUnder = lVersionCur
                  oEltRetainedUnder = oEltCur
                Else
                  ' need to compare first
                  If lVersionCur > lVersionRetainedUnder Then
                    lVersionRetainedUnder = lVersionCur
                    oEltRetainedUnder = oEltCur
                  End If
                End If

                ' cope with lowest version above
              ElseIf lVersionCur > lRequestedVersion Then
                If oEltRetainedAbove Is Nothing Then
                  ' first object above
                  lVersionRetainedAbove = lVersionCur
                  oEltRetainedAbove = oEltCur
                Else
                  ' need to compare first
                  If lVersionCur < lVersionRetainedAbove Then
                    lVersionRetainedAbove = lVersionCur
                    oEltRetainedAbove = oEltCur
                  End If
                End If
              End If
            End If

          Next

          ' // 2 - choose highest vers under, or lowest vers above
          ' if a retained under exists : take it
          If Not oEltRetainedUnder Is Nothing Then
            With oEltRetainedUnder
              ExactIdDiag = CInt(CLng(.SelectSingleNode("@" & C_EL_TGT_AUTOI_DIAG_A).Value))
              ExactIdSupp = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
              ExactIdAppl = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value
              ExactIdVers = .SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value
            End With
            Return CType(oEltRetainedUnder.ParentNode.ParentNode, XmlElement)
          End If

          ' if a retained above exists : take it
          If Not oEltRetainedAbove Is Nothing Then
            With oEltRetainedAbove
              ExactIdDiag = CInt(CLng(.SelectSingleNode("@" & C_EL_TGT_AUTOI_DIAG_A).Value))
              ExactIdSupp = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
              ExactIdAppl = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value
              ExactIdVers = .SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value
            End With
            Return CType(oEltRetainedAbove.ParentNode.ParentNode, XmlElement)
          End If

          ' no target has diag, supp and app, need to find higher or lower between supp and app
          oEltRetainedUnder = Nothing
          oEltRetainedAbove = Nothing

          For Each oEltCur In oListTargetAutoId
            ' retrieve version, supp and app
            vSupp = oEltCur.SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
            vAppl = CLng(Val("&h" & oEltCur.SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value & "&"))
            lVersionCur = CLng(Val("&h" & oEltCur.SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value & "&"))

            ' Supplier and application must match. An equal version returns at once, with the
            ' ExactId outputs taken from it.
            If (vSupp = Supplier And vAppl = lRequestedAppl) Then
              ' categorize into two sets
              If lVersionCur = lRequestedVersion Then

                ' if a perfect match (supp, app, version) exists, take it
                With oEltCur
                  ExactIdDiag = CInt(CLng(.SelectSingleNode("@" & C_EL_TGT_AUTOI_DIAG_A).Value))
                  ExactIdSupp = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
                  ExactIdAppl = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value
                  ExactIdVers = .SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value
                End With
                Return CType(oEltCur.ParentNode.ParentNode, XmlElement)

              Else
                ' need to find highest version under first
                If lVersionCur < lRequestedVersion Then
                  ' cope with highest version under
                  If oEltRetainedUnder Is Nothing Then
                    ' first object under
                    lVersionRetainedUnder = lVersionCur
                    oEltRetainedUnder = oEltCur
                  Else
                    ' need to compare first
                    If lVersionCur > lVersionRetainedUnder Then
                      lVersionRetainedUnder = lVersionCur
                      oEltRetainedUnder = oEltCur
                    End If
                  End If
                ElseIf lVersionCur > lRequestedVersion Then
                  ' cope with lowest version above
                  If oEltRetainedAbove Is Nothing Then
                    ' first object above
                    lVersionRetainedAbove = lVersionCur
                    oEltRetainedAbove = oEltCur
                  Else
                    ' need to compare first
                    If lVersionCur < lVersionRetainedAbove Then
                      lVersionRetainedAbove = lVersionCur
                      oEltRetainedAbove = oEltCur
                    End If
                  End If
                End If
              End If
            End If
          Next

          If Not oEltRetainedUnder Is Nothing Then
            With oEltRetainedUnder
              ExactIdDiag = CInt(CLng(.SelectSingleNode("@" & C_EL_TGT_AUTOI_DIAG_A).Value))
              ExactIdSupp = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
              ExactIdAppl = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value
              ExactIdVers = .SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value
            End With
            Return CType(oEltRetainedUnder.ParentNode.ParentNode, XmlElement)
          End If

          If Not oEltRetainedAbove Is Nothing Then
            With oEltRetainedAbove
              ExactIdDiag = CInt(CLng(.SelectSingleNode("@" & C_EL_TGT_AUTOI_DIAG_A).Value))
              ExactIdSupp = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SUPP_A).Value
              ExactIdAppl = .SelectSingleNode("@" & C_EL_TGT_AUTOI_SOFT_A).Value
              ExactIdVers = .SelectSingleNode("@" & C_EL_TGT_AUTOI_VERS_A).Value
            End With
            Return CType(oEltRetainedAbove.ParentNode.ParentNode, XmlElement)
          End If

        End If

      End If

    End If

    ' This point is reached when no Function has the address, when the Function has no Target, or
    ' when no AutoIdent matched the supplier and application in either pass.
    Return Nothing

  End Function

  ' Function : FindTargetByIdentificationExactMatch
  ' Task : find node matching exactly the ident
  Public Function FindTargetByIdentificationExactMatch(ByVal Address As Int32, _
    ByVal Diagnostic As Int32, ByVal Supplier As String, _
    ByVal Application As String, ByVal Version As String) As XmlElement

    ' Runs the same two queries as the first step of FindTargetByIdentification, but with no
    ' fallback ranking and no outputs. Any difference in DiagVersion number or in the exact text
    ' of Supplier, Soft or Version gives Nothing.
    Dim oEltFunction As XmlElement = odocEcuList.SelectSingleNode("/" & C_EL_ROOT & "/" & C_EL_FUNCTION & "[number(@" & C_EL_FCT_ADDR_A & ") = """ & CStr(Address) & """]")

    If oEltFunction Is Nothing Then
      Return Nothing
    End If

    ' look for perfect match

    Dim oEltTargetPerfect As XmlElement = oEltFunction.SelectSingleNode(C_EL_TARGET & "[" & C_EL_TGT_AUTOIDENTS _
    & "/" & C_EL_TGT_AUTOI & "[(number(@" & C_EL_TGT_AUTOI_DIAG_A & ") = """ & CStr(Diagnostic) & """) and " _
    & "(@" & C_EL_TGT_AUTOI_SUPP_A & " = """ & Supplier & """) and " _
    & "(@" & C_EL_TGT_AUTOI_SOFT_A & " = """ & Application & """) and " _
    & "(@" & C_EL_TGT_AUTOI_VERS_A & " = """ & Version & """)" _
    & "]]")

    If Not oEltTargetPerfect Is Nothing Then
      Return oEltTargetPerfect
    End If

    Return Nothing

  End Function

  Public Function FindTargetByName(ByVal name As String) As XmlElement
    ' This returns the first target with that Name across all functions. A double quote in the
    ' name is joined in as '"' through concat, XPath 1.0 having no escape within a literal.
    Return odocEcuList.SelectSingleNode("/" & C_EL_ROOT & "/" & C_EL_FUNCTION & "/" & C_EL_TARGET & "[@" & C_EL_TGT_NAME_A & " = concat(""" & Replace(name, """", """, '""', """) & """, '')]")
  End Function

  ''' <summary>
  ''' An empty code returns every Target. Otherwise the code is placed as an element name under
  ''' Projects, so it must be a valid XML name, and only Targets with a Projects child of that name
  ''' are returned.
  ''' </summary>
  Public Function FindTargetListByProjectCode(ByVal projectCode As String) As XmlNodeList
    If projectCode = "" Then
      Return odocEcuList.SelectNodes("/" & C_EL_ROOT & "/" & C_EL_FUNCTION & "/" & C_EL_TARGET)
    Else
      Return odocEcuList.SelectNodes("/" & C_EL_ROOT & "/" & C_EL_FUNCTION & "/" & C_EL_TARGET & "[" & C_EL_TGT_PROJ & "/" & projectCode & "]")
    End If
  End Function

  ''' <summary>
  ''' An empty code returns every Function that has at least one Target. Otherwise a Function is
  ''' returned when any of its Targets lists the project.
  ''' </summary>
  Public Function FindFunctionListByProjectCode(ByVal projectCode As String) As XmlNodeList
    If projectCode = "" Then
      Return odocEcuList.SelectNodes("/" & C_EL_ROOT & "/" & C_EL_FUNCTION & "[" & C_EL_TARGET & "]")
    Else
      Return odocEcuList.SelectNodes("/" & C_EL_ROOT & "/" & C_EL_FUNCTION & "[" & C_EL_TARGET & "/Projects/" & projectCode & "]")
    End If
  End Function

  ' Function : FindTargetListFromFunctionByProjectCode
  ' Purpose : returns list of targets associated to a function, optionally filtered by project
  ' Arguments :
  '   - fctNode : node for function element
  '   - projectCode : project name. Put "" for no project restriction
  Public Function FindTargetListFromFunctionByProjectCode(ByVal fctNode As XmlNode, ByVal projectCode As String) As XmlNodeList
    ' The query is relative to the Function node passed in, so only that Function's own Targets
    ' are returned, filtered the same way as in FindTargetListByProjectCode.
    If projectCode = "" Then
      Return fctNode.SelectNodes(C_EL_TARGET)
    Else
      Return fctNode.SelectNodes(C_EL_TARGET & "[" & C_EL_TGT_PROJ & "/" & projectCode & "]")
    End If
  End Function

  ''' <summary>
  ''' CInt converts the decimal Address text that CreateEcuList writes. A node without the attribute
  ''' makes SelectSingleNode return Nothing, and .Value then throws. The same applies to the name
  ''' and href getters below.
  ''' </summary>
  Public Function GetFctAddress(ByVal fctNode As XmlNode) As Integer
    Return CInt(fctNode.SelectSingleNode("@" & C_EL_FCT_ADDR_A).Value)
  End Function

  Public Function GetFctName(ByVal fctNode As XmlNode) As String
    Return fctNode.SelectSingleNode("@" & C_EL_FCT_NAME_A).Value
  End Function

  Public Function GetTargetName(ByVal targetNode As XmlNode) As String
    Return targetNode.SelectSingleNode("@" & C_EL_TGT_NAME_A).Value
  End Function


  ''' <summary>
  ''' Returns only the first text child. A missing or empty Protocol element gives "". In a rebuilt
  ''' index this text is the label from DetecteProtocol.
  ''' </summary>
  Public Function GetTargetProtocol(ByVal targetNode As XmlNode) As String
    Dim oElt As XmlElement = CType(targetNode.SelectSingleNode(C_EL_TGT_PROT), XmlElement)

    If Not oElt Is Nothing AndAlso Not oElt.SelectSingleNode("text()") Is Nothing Then
      Return oElt.SelectSingleNode("text()").Value
    Else
      Return ""
    End If
  End Function

  ''' <summary>
  ''' Reads the copied Description element. An element holding only CDATA or child elements has no
  ''' text() node, so the result is "".
  ''' </summary>
  Public Function GetTargetDescription(ByVal targetNode As XmlNode) As String
    Dim oElt As XmlElement = CType(targetNode.SelectSingleNode(C_EL_TGT_DESC), XmlElement)

    If Not oElt Is Nothing AndAlso Not oElt.SelectSingleNode("text()") Is Nothing Then
      Return oElt.SelectSingleNode("text()").Value
    Else
      Return ""
    End If
  End Function


  ''' <summary>
  ''' Returns the DateOfficialisation text exactly as copied from the description file. No date
  ''' parsing is done.
  ''' </summary>
  Public Function GetTargetOfficialisation(ByVal targetNode As XmlNode) As String
    Dim oElt As XmlElement = CType(targetNode.SelectSingleNode(C_EL_TGT_OFFD), XmlElement)

    If Not oElt Is Nothing AndAlso Not oElt.SelectSingleNode("text()") Is Nothing Then
      Return oElt.SelectSingleNode("text()").Value
    Else
      Return ""
    End If
  End Function


  ''' <summary>
  ''' upload is optional and CreateEcuList never writes it, so a rebuilt index gives "" for every
  ''' Target.
  ''' </summary>
  Public Function GetTargetUpload(ByVal targetNode As XmlNode) As String
    Dim oAttr As XmlAttribute = CType(targetNode.SelectSingleNode("@" & C_EL_TGT_UPLOAD_A), XmlAttribute)

    If oAttr Is Nothing Then
      Return ""
    Else
      Return oAttr.Value
    End If
  End Function

  ''' <summary>
  ''' The href is a bare file name, which is resolved against the folder of the index.
  ''' </summary>
  Public Function GetTargetHref(ByVal targetNode As XmlNode) As String
    Return targetNode.SelectSingleNode("@" & C_EL_TGT_HREF_A).Value
  End Function

  ''' <summary>
  ''' Returns the parent Function of the Target, whose address and name can then be read with
  ''' GetFctAddress and GetFctName.
  ''' </summary>
  Public Function GetTargetFctNode(ByVal targetNode As XmlNode) As XmlElement
    Return CType(targetNode.SelectSingleNode(".."), XmlElement)
  End Function

End Class
