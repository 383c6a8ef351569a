' Hosts the simulator's main window. Menu items and toolbar buttons pass project load, save and
' new-project requests to the Ihm12 control, and Ihm12's EcuAdded, EcuRemoved and newProjectDone
' events switch the save controls (toolbar button 3 and MenuItem6) on or off together. Two panels
' can be shown in place of Ihm12: one packs a project XML and the files of its project folder into
' a .sim ZIP archive, and the other lists such an archive and then unpacks it. Each is a two-step
' flow (MenuItem9 then Ok1, MenuItem10 then Button2). The second handler reads the file name left
' in ProjectDialog1 or ImportDialog1 by the first, so the steps must run in that order.
Imports System.IO
Imports System.Xml
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Checksum
Imports ICSharpCode.SharpZipLib.Zip

Public Class Form1
    Inherits System.Windows.Forms.Form

    Public nameobj As String
    Public thread As System.Threading.Thread

    Private Declare Function WinExec Lib "kernel32" (ByVal lpCmdLine As String, ByVal nCmdShow As Long) As Long

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Hides both panels first so Ihm12 is visible again. It then passes the installation and
    ''' license values that Ihm12 exposes to the About dialog before showing it modally.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click

        GroupBox1.Visible = False
        Importgroup.Visible = False
        Ihm12.Visible = True

        Dim Aboutform As About
        Aboutform = New About
        Aboutform.VsdInformation(Ihm12.DDT_ServerName, Ihm12.DDT_DoNotUseWeb, Ihm12.DDT_LicenseTo, Ihm12.DDT_ExpirationDate, Ihm12.DDT_SetupVersion, Ihm12.DDT_DataServerInstall, Ihm12.DDT_SupplierName)

        Aboutform.ShowDialog()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        Dim Logform As Form2
        Logform = New Form2
        Logform.setShow()
        Logform.ShowDialog()

    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click


        ' loadListEcu reports through its exception message. "NewDone" turns the save controls
        ' off, and any other message turns them on. If it returns normally, this handler leaves
        ' the controls as they are.
        Try
            Ihm12.loadListEcu()
        Catch ex As Exception
            'si déjà un projet ouvert
            If ex.Message <> "NewDone" Then
                ToolBar1.Buttons(3).Enabled = True
                MenuItem6.Enabled = True
            Else
                ToolBar1.Buttons(3).Enabled = False
                MenuItem6.Enabled = False
            End If
        End Try

    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click

        Ihm12.saveEcuList()
    End Sub
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click

        If MsgBox("Make new project will lost information if you do not save it" & _
                  "before, do you confirm ?", MsgBoxStyle.OKCancel, "Warning") = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        ' The False argument is passed unchanged to Ihm12. Any failure is shown to the user with
        ' the exception text.
        Try
            Ihm12.newProject(False)
        Catch ex As Exception
            MsgBox("Error in New Project :" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Buttons are told apart by Tag: 1 loads, 2 saves and 3 starts a new project. Before any of
    ''' them acts, both panels are hidden and Ihm12 is restored.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        GroupBox1.Visible = False
        Importgroup.Visible = False
        Ihm12.Visible = True

        'load the project
        If e.Button.Tag = 1 Then


            Try
                Ihm12.loadListEcu()
            Catch ex As Exception
                'si déjà un projet ouvert
                If ex.Message <> "NewDone" Then
                    ToolBar1.Buttons(3).Enabled = True
                    MenuItem6.Enabled = True
                Else
                    ToolBar1.Buttons(3).Enabled = False
                    MenuItem6.Enabled = False
                End If
            End Try

        End If

        'save the project
        If e.Button.Tag = 2 Then

            Ihm12.saveEcuList()

        End If

        'new project
        If e.Button.Tag = 3 Then


            If MsgBox("Make new project will lost information if you do not save it" & _
                      "before, do you confirm ?", MsgBoxStyle.OKCancel, "Warning") = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            Try
                ' Unlike the menu command, a failure here shows no message; it only disables the
                ' save controls.
                Ihm12.newProject(False)
            Catch ex As Exception
                ToolBar1.Buttons(3).Enabled = False
                MenuItem6.Enabled = False
            End Try


        End If

    End Sub

    Private Sub MenuItem1_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Select

    End Sub


    ''' <summary>
    ''' Any added ECU makes saving and resetting possible, so both controls are switched on.
    ''' </summary>
    Private Sub Ihm12_EcuAdded() Handles Ihm12.EcuAdded
        'les coll sont remplies
        'on peut reset le projet
        ToolBar1.Buttons(3).Enabled = True
        MenuItem6.Enabled = True

    End Sub

    Private Sub Ihm12_EcuRemoved() Handles Ihm12.EcuRemoved

        'si il n'y a plus d'ecu à la suppression
        'colEcu est vide on empeche le reset du proj
        If Ihm12.haveEcu = False Then
            ToolBar1.Buttons(3).Enabled = False
            MenuItem6.Enabled = False
        End If

    End Sub

    Private Sub Ihm12_newProjectDone() Handles Ihm12.newProjectDone
        ' A fresh project has nothing to save, so both controls go off.
        ToolBar1.Buttons(3).Enabled = False
        MenuItem6.Enabled = False
    End Sub


    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is cancelled while EndDiagSession returns False, so the window stays open until
        ' the simulation is stopped.
        If Ihm12.EndDiagSession() = False Then
            MsgBox("Please Shutdown the Simulation by pressing ""Start/Stop Simulation Button""")
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' First export step. The chosen file must parse as XML and contain the text "EcuCollection"
    ''' anywhere in its markup. On a parse error or a missing marker, the panel is hidden again and
    ''' Ihm12 returns. On success, the panel stays open for Ok1.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click

        Dim nomProject As String
        Dim ProjdocXml As New XmlDocument

        'choosing project file
        If ProjectDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            'showing the gbox for export
            Ihm12.Visible = False
            Label1.Text = "Export Project  :" & ProjectDialog1.FileName
            GroupBox1.Visible = True
            ' Centres the panel on the form. For example, a form 800 wide and a panel 300 wide
            ' give Left = 400 - 150 = 250.
            GroupBox1.Left = (Me.Width / 2) - (GroupBox1.Width / 2)
            GroupBox1.Top = (Me.Height / 2) - (GroupBox1.Height / 2)

            nomProject = ProjectDialog1.FileName

            'when load file set new name
            Try
                ' With no resolver, loading fetches no external DTDs or entities referenced by the
                ' file.
                ProjdocXml.XmlResolver = Nothing
                ProjdocXml.Load(nomProject)

                ' The marker is searched in the raw markup text, so it may appear as an element
                ' name, an attribute or plain content.
                If ProjdocXml.InnerXml.IndexOf("EcuCollection", 0) = -1 Then
                    ProjdocXml = Nothing
                    MsgBox("This file is not a Simulator Project !", MsgBoxStyle.Critical, "Error")
                    Ihm12.Visible = True
                    GroupBox1.Visible = False
                    Exit Sub
                End If

            Catch ex As Exception
                MsgBox("Error when loading file !", MsgBoxStyle.Critical, "Error")
                Ihm12.Visible = True
                GroupBox1.Visible = False
                ProjdocXml = Nothing
                Exit Sub
            End Try

        End If

    End Sub

    Private Sub Browse1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Browse1.Click


        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            TextBox1.Text = SaveFileDialog1.FileName

            ' The extension comparison is case-sensitive. "proj.zip" becomes "proj.zip.sim" and
            ' "proj.SIM" becomes "proj.SIM.sim", while "proj.sim" is kept.
            If Path.GetExtension(TextBox1.Text) <> ".sim" Then
                TextBox1.Text &= ".sim"
            End If

        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' Ok1 is enabled only for text longer than one character.
        If TextBox1.Text.Length > 1 Then
            Ok1.Enabled = True
        Else
            Ok1.Enabled = False
        End If

    End Sub

    Private Sub Cancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel1.Click
        GroupBox1.Visible = False
        Ihm12.Visible = True
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        GroupBox1.Visible = False
        Importgroup.Visible = False
        Ihm12.Visible = True
    End Sub

    ''' <summary>
    ''' Second export step. The archive holds the project file chosen in MenuItem9, followed by
    ''' every file in its project folder. On any failure, the partial archive is removed and the
    ''' panel stays open.
    ''' </summary>
    Private Sub Ok1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok1.Click

        'stream export here

        Dim crc As New Crc32()
        Dim str_path As String = Application.LocalUserAppDataPath.Substring(0, Application.LocalUserAppDataPath.IndexOf(Application.ProductVersion)) & "\Project\" & SimulateurLibrary.Ihm1.Trouve_Carac(Path.GetFileName(ProjectDialog1.FileName), False)

        Dim TousFichier() As String

        Try
            ' GetFiles lists only files directly in the folder, not subfolders. A missing folder
            ' ends the export before any archive file is created.
            TousFichier = Directory.GetFiles(str_path)
        Catch
            MsgBox("Cannot Find Project Folder")
            Exit Sub
        End Try

        Dim objZip As Zip.ZipOutputStream
        Dim fs As FileStream

        Try
            'récupération du path d'export
            objZip = New Zip.ZipOutputStream(File.Create(TextBox1.Text))

            objZip.SetLevel(6) ' 0-9, 9 being the highest level of compression

            'Cree le project file *.sim
            fs = File.OpenRead(ProjectDialog1.FileName)

            ' VB array bounds are upper indices, so Length - 1 gives exactly Length bytes. A
            ' 500-byte file yields indices 0 to 499.
            Dim bytebuffer(fs.Length - 1) As Byte
            fs.Read(bytebuffer, 0, bytebuffer.Length)
            ' Entries are named with the full source path. Import later relies on this, taking
            ' only the file name part for placement.
            Dim objZipEntry As New Zip.ZipEntry(ProjectDialog1.FileName)

            objZipEntry.DateTime = DateTime.Now
            ' Size and Crc are filled in before PutNextEntry so the entry header written by that
            ' call carries them.
            objZipEntry.Size = fs.Length
            fs.Close()
            crc.Reset()
            crc.Update(bytebuffer)
            objZipEntry.Crc = crc.Value
            objZip.PutNextEntry(objZipEntry)
            objZip.Write(bytebuffer, 0, bytebuffer.Length)


            ' Every folder file follows the project file. MenuItem10 checks that each entry after
            ' the first ends in .xml.
            For Each FicheFichier As String In TousFichier

                fs = File.OpenRead(FicheFichier)
                ' The buffer is resized per file, so each entry gets exactly its own length.
                ReDim bytebuffer(CType(fs.Length - 1, Int32))
                fs.Read(bytebuffer, 0, bytebuffer.Length)
                objZipEntry = New Zip.ZipEntry(FicheFichier)

                objZipEntry.DateTime = DateTime.Now
                objZipEntry.Size = fs.Length
                fs.Close()
                crc.Reset()
                crc.Update(bytebuffer)
                objZipEntry.Crc = crc.Value
                objZip.PutNextEntry(objZipEntry)
                objZip.Write(bytebuffer, 0, bytebuffer.Length)
            Next

            ' Finish writes the archive's central directory, and Close then releases the
            ' underlying file created by File.Create.
            objZip.Finish()
            objZip.Close()
        Catch ex As Exception
            ' An unreadable project file or an invalid destination: what is open is closed and the
            ' unfinished archive removed.
            If Not IsNothing(fs) Then fs.Close()
            If Not IsNothing(objZip) Then
                objZip.Close()
                ' The archive is deleted after Close, because the file is still held open until
                ' then.
                File.Delete(TextBox1.Text)
            End If
            MsgBox("Export failed : " & ex.Message, MsgBoxStyle.Critical, "Error")
            Exit Sub
        End Try
        MessageBox.Show("Export complete")

        ' Only a successful export returns to Ihm12. After a failure, the panel stays open so
        ' another destination can be tried.
        Ihm12.Visible = True
        GroupBox1.Visible = False

    End Sub

    ''' <summary>
    ''' First import step. It lists every entry name of the chosen archive in ListView1 so the user
    ''' can review it before choosing a folder and running Button2.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click

        Dim strPassword As String
        Dim zipIS As Zip.ZipInputStream
        Dim objZipEntry As Zip.ZipEntry
        Dim strb As System.Text.StringBuilder

        If ImportDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            'on supprime tout element déjà listé
            Ihm12.Visible = False
            ' The list is cleared first so entries from an earlier archive do not mix with the new
            ' ones.
            ListView1.Items.Clear()

            'show the project config for opening
            Label4.Text = "Import Project  :" & ImportDialog1.FileName
            Importgroup.Visible = True
            Importgroup.Left = (Me.Width / 2) - (Importgroup.Width / 2)
            Importgroup.Top = (Me.Height / 2) - (Importgroup.Height / 2)


            'stream part
            Try

                'le try ici permet de vérifier que le fichier peut être ouvert
                zipIS = New Zip.ZipInputStream(File.OpenRead(ImportDialog1.FileName))
                strb = New System.Text.StringBuilder(strPassword)


                'parcours des fichiers dans l'archive
                objZipEntry = zipIS.GetNextEntry

                'on rempli la listview
                Do Until IsNothing(objZipEntry)
                    ' Each name is added before the next entry is fetched. A rejected entry
                    ' therefore never appears, but all names before it stay listed.
                    ListView1.Items.Add(objZipEntry.Name)
                    Dim bytebuffer() As Byte
                    Dim intBufferSize As Integer = 2048
                    ReDim bytebuffer(intBufferSize)
                    objZipEntry = zipIS.GetNextEntry

                    'check the XML project
                    If Not IsNothing(objZipEntry) AndAlso Path.GetExtension(objZipEntry.Name) <> ".xml" Then
                        Importgroup.Visible = False
                        Ihm12.Visible = True
                        MsgBox("This Archive seems invalide", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Check please")
                        zipIS.Close()
                        Exit Do
                    End If

                Loop

                zipIS.Close()


            Catch ex As Exception

                ' A corrupt archive or an unreadable file lands here, and the stream is closed if
                ' it was opened.
                If Not IsNothing(zipIS) Then zipIS.Close()
                Importgroup.Visible = False
                Ihm12.Visible = True
                MsgBox("This Archive seems invalide", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Check please")

            End Try

        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Importgroup.Visible = False
        Ihm12.Visible = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' If the dialog is cancelled, SelectedPath keeps its earlier value, which is still copied
        ' into TextBox2.
        FolderBrowserDialog1.ShowDialog()
        TextBox2.Text = FolderBrowserDialog1.SelectedPath

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

        ' Three characters is the shortest accepted path. For example, "C:\" enables import, while
        ' "C:" does not.
        If TextBox2.TextLength > 2 Then
            Button2.Enabled = True
        Else
            Button2.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Second import step, done in two passes over the archive. The first pass creates a Project
    ''' subfolder for each entry. The second pass writes each entry's bytes, sending Answer and Data
    ''' files into a Project subfolder and all others into the folder typed in TextBox2.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim tDirectory As String
        Dim sPath As String
        Dim SW As FileStream
        Dim DestinationRep As String
        Dim parcoursObjEnt As Zip.ZipEntry
        Dim parcoursZIPinterne As Zip.ZipInputStream

        'Parcours Archive interne
        Dim Buffer() As Byte
        Dim nToRead As Integer

        Try
            DestinationRep = FolderBrowserDialog1.SelectedPath


            'Declaration de l'Archive interne
            parcoursZIPinterne = New Zip.ZipInputStream(File.OpenRead(ImportDialog1.FileName))

            'On extrait les Files Et on les place dans les bons directory
            Do

                'lecture de l'archive
                parcoursObjEnt = parcoursZIPinterne.GetNextEntry
                ' GetNextEntry returns Nothing past the last entry. Names are matched by
                ' substring, so "EcuAnswer.xml" also counts as an Answer file and gets no folder.
                ' Any other name, such as "Brake.xml", yields Project\Brake, created only when
                ' absent.
                If parcoursObjEnt Is Nothing Then
                    Exit Do
                End If

                'si pas Answer ou Data file
                If Path.GetFileName(parcoursObjEnt.Name).IndexOf("Answer.xml") = -1 And _
                   Path.GetFileName(parcoursObjEnt.Name).IndexOf("Data.xml") = -1 Then

                    'Get directory Name without extension
                    tDirectory = Path.GetFileNameWithoutExtension(parcoursObjEnt.Name)

                    'if already exist do not create
                    If Not Directory.Exists(Application.LocalUserAppDataPath.Substring(0, Application.LocalUserAppDataPath.IndexOf(Application.ProductVersion)) & "\Project\" & "\" & tDirectory) Then
                        'Creating directory of ECU
                        Directory.CreateDirectory(Application.LocalUserAppDataPath.Substring(0, Application.LocalUserAppDataPath.IndexOf(Application.ProductVersion)) & "\Project\" & "\" & tDirectory)
                    End If

                End If

            Loop
            ' ZipInputStream only reads forward, so the archive is closed and opened again for the
            ' second pass.
            parcoursZIPinterne.Close()
            parcoursZIPinterne = New Zip.ZipInputStream(File.OpenRead(ImportDialog1.FileName))

            'On extrait les files
            Do

                'lecture de l'archive
                parcoursObjEnt = parcoursZIPinterne.GetNextEntry
                ' tDirectory is not reassigned in this pass. It still holds the folder name from
                ' the last non-Answer, non-Data entry of the first pass.
                If parcoursObjEnt Is Nothing Then
                    Exit Do
                End If

                'set size for files

                nToRead = 2048
                ' New Byte(2048) has 2049 elements, and Read fills at most Buffer.Length of them
                ' per call.
                Buffer = New Byte(2048) {}

                'si pas Answer ou Data file
                If Path.GetFileName(parcoursObjEnt.Name).IndexOf("Answer.xml") = -1 And _
                   Path.GetFileName(parcoursObjEnt.Name).IndexOf("Data.xml") = -1 Then
                    ' Entry folders are dropped. Two entries with the same file name would be
                    ' written to one path, and the later one replaces the earlier.
                    sPath = TextBox2.Text & "\" & Path.GetFileName(parcoursObjEnt.Name)
                Else
                    ' For example, if the last non-Answer, non-Data entry in the first pass was
                    ' "EcuA.xml", then both Answer.xml and Data.xml are written to Project\EcuA.
                    sPath = Application.LocalUserAppDataPath.Substring(0, Application.LocalUserAppDataPath.IndexOf(Application.ProductVersion)) & "\Project\" & tDirectory & "\" & Path.GetFileName(parcoursObjEnt.Name)
                End If


                'Writing the file
                SW = File.Create(sPath)
                ' Each output file is closed even when a read or write throws, and the outer Catch
                ' then reports the error.
                Try
                    Do
                        nToRead = parcoursZIPinterne.Read(Buffer, 0, Buffer.Length)

                        If nToRead <= 0 Then
                            Exit Do
                        End If
                        ' The bytes are written as read, so every file comes through byte for byte.
                        SW.Write(Buffer, 0, nToRead)
                    Loop
                Finally
                    SW.Close()
                End Try

            Loop

        Catch ex As Exception
            Importgroup.Visible = False
            Ihm12.Visible = True
            MsgBox("Import failed : " & ex.Message, MsgBoxStyle.Critical, "Error")
            Exit Sub
        Finally
            ' This also runs after the Exit Sub in the Catch, so the archive is closed on both
            ' success and failure.
            If Not IsNothing(parcoursZIPinterne) Then parcoursZIPinterne.Close()
        End Try

        MsgBox("Import done sucessfully", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ready to load project")
        ' The panel is hidden only after the message is dismissed, since the message box is
        ' application-modal.
        Importgroup.Visible = False
        Ihm12.Visible = True

    End Sub

    Private Sub Ihm12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ihm12.Load

    End Sub

End Class
