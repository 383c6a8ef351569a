' Loads a projects XML file into a table of manufacturers keyed by name, each holding its projects
' keyed by code, and answers lookups by project code. A fallback project named "All Projects" is
' built first and is returned whenever no manufacturer lists the requested code. The
' DefaultAddressing node can set that fallback's addressing URI. Addressing, picture and scripts
' paths are resolved against the path of ProjectsUrl. Any error while loading is shown in a
' message box and swallowed, so the object keeps whatever was added before the failure.
Imports System.Xml

Public Class d2kprojects
    Inherits Object
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Serves as both Name and Code of the fallback project, so it never comes from the XML file.
    ''' </summary>
    Public Const C_DEFAULT_PROJECT As String = "All Projects"

    Private Const C_PRJ_NODE_ROOT As String = "projects"
    Private Const C_PRJ_DEFAULTADDRESSING As String = "DefaultAddressing"
    Private Const C_PRJ_MANUFACTURER As String = "Manufacturer"
    Private Const C_PRJ_MAN_NAME As String = "name"
    Private Const C_PRJ_MAN_PICTURE As String = "Picture"
    Private Const C_PRJ_PROJECT As String = "project"

    Private Const C_ATTR_PRJ_CODE As String = "code"
    Private Const C_ATTR_PRJ_NAME As String = "name"

    Private Const C_PRJ_PRJ_ADDRESSING As String = "addressing"
    Private Const C_PRJ_PRJ_PICTURE As String = "picture"
    Private Const C_PRJ_PRJ_SCRIPTS As String = "scripts"

    Private mvar_DefaultProject As Project

    ''' <summary>
    ''' Keys are manufacturer names, and Hashtable.Add rejects a repeated name with an
    ''' ArgumentException.
    ''' </summary>
    Private mvar_Manufacturers As New Hashtable

    Public Sub New()
        mvar_DefaultProject = New Project
        mvar_DefaultProject.Name = C_DEFAULT_PROJECT
        mvar_DefaultProject.Code = C_DEFAULT_PROJECT
    End Sub

    ''' <summary>
    ''' The fallback project is created before load runs so that the DefaultAddressing step has an
    ''' object to write into.
    ''' </summary>
    Public Sub New(ByVal ProjectsUrl As System.Uri, ByVal ProjectsFileUrl As System.Uri)

        mvar_DefaultProject = New Project
        mvar_DefaultProject.Name = C_DEFAULT_PROJECT
        mvar_DefaultProject.Code = C_DEFAULT_PROJECT

        load(ProjectsUrl, ProjectsFileUrl)
    End Sub


    Public ReadOnly Property DefaultProject() As Project
        Get
            DefaultProject = mvar_DefaultProject
        End Get
    End Property

    Public Sub add(ByVal manufacturer As Manufacturer)
        ' A second manufacturer with an existing name throws here; inside load that exception ends
        ' loading through its Catch.
        mvar_Manufacturers.Add(manufacturer.Name, manufacturer)
    End Sub

    Public Function GetProjectByCode(ByVal projectCode As String) As Project
        Dim man As Manufacturer
        Dim prj As Project

        ' Hashtable order is unspecified, so if two manufacturers share a project code, which one
        ' is returned is not defined. Key matching is case-sensitive.
        For Each man In mvar_Manufacturers.Values
            prj = man.item(projectCode)
            If Not prj Is Nothing Then
                Return prj
            End If
        Next


        ' Reached for unknown codes and for an empty table, so callers always get a Project and
        ' never Nothing.
        Return mvar_DefaultProject

    End Function

    Public Sub load(ByVal ProjectsUrl As System.Uri, ByVal ProjectsFileUrl As System.Uri)
        Try
            Dim xmlProjectsDoc As New XmlDocument
            Dim readerSettings As New XmlReaderSettings
            ' Ignoring the DTD lets a file with a DOCTYPE load, whereas the default setting would
            ' reject it.
            readerSettings.DtdProcessing = DtdProcessing.Ignore
            Using projectsReader As XmlReader = XmlReader.Create(ProjectsFileUrl.ToString, readerSettings)
                xmlProjectsDoc.Load(projectsReader)
            End Using

            Dim ManufacturerNode As XmlNode
            Dim xmlNodeChild As XmlNode
            Dim DefaultAdressingNode As XmlNode
            Dim ManufacturerNamenode As XmlNode
            Dim ManufacturerPicturenode As XmlNode

            Dim newManufacturer As Manufacturer
            Dim newProject As Project

            ''''' Processing DEFAULT ADDRESSING ''''''''
            DefaultAdressingNode = xmlProjectsDoc.SelectSingleNode("/" & C_PRJ_NODE_ROOT & "/" & C_PRJ_DEFAULTADDRESSING)
            If Not DefaultAdressingNode Is Nothing Then
                mvar_DefaultProject.Addressing = New System.Uri(ProjectsUrl, ProjectsUrl.AbsolutePath & "/" & _
                                                            DefaultAdressingNode.SelectSingleNode("text()").Value)
            End If


            ''''' PROCESSING MANUFACTURERS '''''''''''''

            ''''' PROCESSING MANUFACTURER NODES '''''''''

            For Each ManufacturerNode In xmlProjectsDoc.SelectNodes("/" & C_PRJ_NODE_ROOT & "/" & C_PRJ_MANUFACTURER)
                newManufacturer = New Manufacturer
                ManufacturerNamenode = ManufacturerNode.SelectSingleNode(C_PRJ_MAN_NAME)
                ' A manufacturer without a name element is skipped together with all of its
                ' projects.
                If Not ManufacturerNamenode Is Nothing Then
                    newManufacturer.Name = ManufacturerNamenode.SelectSingleNode("text()").Value

                    ManufacturerPicturenode = ManufacturerNode.SelectSingleNode(C_PRJ_MAN_PICTURE)
                    If Not ManufacturerPicturenode Is Nothing Then
                        newManufacturer.Picture = New System.Uri(ProjectsUrl, ProjectsUrl.AbsolutePath & "/" & _
                                       ManufacturerPicturenode.SelectSingleNode("text()").Value)
                    End If

                    For Each xmlNodeChild In ManufacturerNode.SelectNodes(C_PRJ_PROJECT)
                        newProject = New Project

                        ' This variable is reused for every attribute and child lookup below, not
                        ' only for pictures. A project without a code attribute is dropped.
                        ManufacturerPicturenode = xmlNodeChild.SelectSingleNode("@" & C_ATTR_PRJ_CODE)
                        If Not ManufacturerPicturenode Is Nothing Then
                            newProject.Code = ManufacturerPicturenode.Value

                            ManufacturerPicturenode = xmlNodeChild.SelectSingleNode("@" & C_ATTR_PRJ_NAME)
                            If Not ManufacturerPicturenode Is Nothing Then
                                newProject.Name = ManufacturerPicturenode.Value
                            Else
                                ' With no name attribute, the code doubles as the display name.
                                newProject.Name = newProject.Code
                            End If


                            ManufacturerPicturenode = xmlNodeChild.SelectSingleNode(C_PRJ_PRJ_ADDRESSING)
                            If Not ManufacturerPicturenode Is Nothing Then
                                newProject.Addressing = New System.Uri(ProjectsUrl, ProjectsUrl.AbsolutePath & "/" & _
                                               ManufacturerPicturenode.SelectSingleNode("text()").Value)
                            End If

                            ManufacturerPicturenode = xmlNodeChild.SelectSingleNode(C_PRJ_PRJ_PICTURE)
                            If Not ManufacturerPicturenode Is Nothing Then
                                newProject.PictureUrl = New System.Uri(ProjectsUrl, ProjectsUrl.AbsolutePath & "/" & _
                                               ManufacturerPicturenode.SelectSingleNode("text()").Value)
                            End If

                            ManufacturerPicturenode = xmlNodeChild.SelectSingleNode(C_PRJ_PRJ_SCRIPTS)
                            If Not ManufacturerPicturenode Is Nothing Then
                                newProject.ScriptsUrl = New System.Uri(ProjectsUrl, ProjectsUrl.AbsolutePath & "/" & _
                                               ManufacturerPicturenode.SelectSingleNode("text()").Value)
                            End If


                            ' A project code repeated within one manufacturer throws here. That
                            ' manufacturer is then never added, and neither are any later ones.
                            newManufacturer.add(newProject)
                        End If
                    Next

                    ' The manufacturer is added only after all of its projects succeed, so a
                    ' failure never leaves a half-filled manufacturer in the table.
                    Me.add(newManufacturer)
                End If
            Next ManufacturerNode

            xmlProjectsDoc = Nothing
        Catch ex As Exception
            ' Shows the message and the stack trace, then returns normally. A constructor call
            ' therefore still yields an object that may be empty or partly loaded.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub


    Public Class Manufacturer
        Inherits Object
        Implements Collections.IEnumerable

        Public Name As String
        Public Picture As Uri

        Private mvar_Projects As New Hashtable

        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
        Public Sub add(ByVal newProject As Project)
            ' Keys are project codes and are compared case-sensitively. A repeated code throws an
            ' ArgumentException.
            mvar_Projects.Add(newProject.Code, newProject)
        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            GetEnumerator = mvar_Projects.Values.GetEnumerator
        End Function

        Default Public ReadOnly Property item(ByVal code As String) As Project
            Get
                ' An unknown code returns Nothing from the Hashtable, and GetProjectByCode relies
                ' on that to move on to the next manufacturer.
                item = CType(mvar_Projects.Item(code), Project)
            End Get
        End Property

    End Class

    Public Class Project
        Public Code As String
        Public Name As String
        Public Addressing As Uri 'URL of the project addressing file
        Public PictureUrl As Uri
        Public ScriptsUrl As Uri
    End Class

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        ' Enumerates Manufacturer objects, not projects, and the fallback project is not included.
        GetEnumerator = mvar_Manufacturers.Values.GetEnumerator
    End Function
End Class
