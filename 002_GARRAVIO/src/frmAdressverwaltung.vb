' Edits the list of letterhead addresses kept in the parent form's address DataSet, previews the
' chosen address text and logo in a picture box, and writes the whole table back to an XML file.
' Load takes the DataSet from the parent and fills the combo box with one item per row. Selecting
' an item copies that row into the text boxes and option controls, then redraws the preview
' through DrawImage, which calls ClearImage, DrawString and ScaleImage in that order. The New and
' Edit buttons set the IsNewAddress or IsChangedAddress flag. Save runs CheckAddress and then
' SaveDataset, which writes the file, fills the parent's customer object and refreshes the
' protocol preview. IsActivated stays False until Shown and IsSystem is True while code fills
' controls, so the change handlers ignore both cases.
Imports System.IO
Imports System.Data
Imports System.Windows.Forms
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Image
Imports System.Drawing.Bitmap
Imports System.Drawing.Font
Imports System.Globalization

Friend Class frmAdressverwaltung

    ''' <summary>
    ''' Owner form that supplies language texts, the customer and printer objects, paths and
    ''' logging; it must be set through SetMyParent before Load, because nearly every method
    ''' dereferences it.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Number-to-text conversions for pixel sizes and percentages use the invariant culture, so the
    ''' labels look the same under any user locale.
    ''' </summary>
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' ds is the parent's address DataSet; dt is its first table and the source of every row index
    ''' used in this form.
    ''' </summary>
    Private ds As DataSet = Nothing
    Private dt As DataTable = Nothing
    ''' <summary>
    ''' Shared scratch row reused by many methods; after any of them returns it points at whichever
    ''' row that method touched last, so don't rely on it between calls.
    ''' </summary>
    Private dr As DataRow = Nothing

#Region "Deklarationen"

    Dim Font8Normal As Font = Nothing
    Dim Font8Bold As Font = Nothing
    Dim Font8BoldItalic As Font = Nothing

    ''' <summary>
    ''' Graphics for the current drawing target; each method disposes the previous one before
    ''' creating a new one, so only one is alive at a time.
    ''' </summary>
    Dim btgr As Graphics = Nothing
    Dim brush As SolidBrush = Nothing
    ''' <summary>
    ''' Last bitmap created by InitializeEmptyImage or ClearImage.
    ''' </summary>
    Dim bmp As Bitmap = Nothing 'as BitMap

    ''' <summary>
    ''' Folder of the last picked image, so the open dialog starts there next time.
    ''' </summary>
    Dim LastImagePath As String = String.Empty

    ''' <summary>
    ''' Mode flags set by the New and Edit buttons and both cleared after a successful save;
    ''' together with HasChanged they decide whether closing asks for confirmation.
    ''' </summary>
    Dim IsNewAddress As Boolean = False
    Dim IsChangedAddress As Boolean = False
    ''' <summary>
    ''' Blank white bitmap used as the customer image when no logo is wanted.
    ''' </summary>
    Dim EmptyImage As Drawing.Image = Nothing

    ''' <summary>
    ''' Logo currently loaded from a file or from the letter_head resource; it is also handed to the
    ''' parent's customer object.
    ''' </summary>
    Dim FullImage As Drawing.Image = Nothing

    Dim IsSaved As Boolean = False
    Dim HasChanged As Boolean = False
    Dim IsSystem As Boolean = False

    ''' <summary>
    ''' False until the Shown event, so control events raised while Load sets defaults don't redraw
    ''' or mark changes.
    ''' </summary>
    Private IsActivated As Boolean = False

#End Region

    ''' <summary>
    ''' Asks for confirmation when a new or edited address or a changed option is pending; answering
    ''' No cancels the close, and any error is logged while the form still closes.
    ''' </summary>
    Private Sub frmFarbe_FormClosing(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' And binds tighter than AndAlso here, so the whole flag test is skipped once the form
            ' is disposed.
            If Not Me.IsDisposed AndAlso (IsChangedAddress Or IsNewAddress Or HasChanged) And Not IsSaved Then
                Dim result As Integer
                Dim msg As String = MyParent._lang.GetLangVal("General", "Abbrechen")
                result = MessageBox.Show(msg & "?", MyParent._lang.GetLangVal("General", "MessageBox Hinweis"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If result = Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            WriteError("Sub frmFarbe_FormClosing", ex)
        End Try

    End Sub

#Region "Cleanup()"
    ''' <summary>
    ''' Disposes the fonts, brush, Graphics, bitmap and empty image, and drops the references. ds,
    ''' dt, dr and FullImage are only set to Nothing, because the DataSet comes from the parent and
    ''' FullImage is also given to the parent's customer object. Finally resets the wait cursor even
    ''' when a disposal throws.
    ''' </summary>
    Private Sub Cleanup()
        Try
            If Font8Normal IsNot Nothing Then
                Font8Normal.Dispose()
                Font8Normal = Nothing
            End If
            If Font8Bold IsNot Nothing Then
                Font8Bold.Dispose()
                Font8Bold = Nothing
            End If
            If Font8BoldItalic IsNot Nothing Then
                Font8BoldItalic.Dispose()
                Font8BoldItalic = Nothing
            End If

            If btgr IsNot Nothing Then
                btgr.Dispose()
                btgr = Nothing
            End If
            If brush IsNot Nothing Then
                brush.Dispose()
                brush = Nothing
            End If
            If bmp IsNot Nothing Then
                bmp.Dispose()
                bmp = Nothing
            End If
            If EmptyImage IsNot Nothing Then
                EmptyImage.Dispose()
                EmptyImage = Nothing
            End If
            If ds IsNot Nothing Then
                ds = Nothing
            End If
            If dt IsNot Nothing Then
                dt = Nothing
            End If
            If dr IsNot Nothing Then
                dr = Nothing
            End If
            If FullImage IsNot Nothing Then
                FullImage = Nothing
            End If

            MyParent = Nothing
            CI = Nothing
            LastImagePath = Nothing
            IsNewAddress = False
            IsChangedAddress = False
            IsSaved = False
            HasChanged = False
            IsSystem = False
            IsActivated = False
        Catch ex As Exception
            WriteError("Sub Cleanup", ex)
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub
#End Region

#Region "Dispose"
    ''' <summary>
    ''' Runs the base Dispose(True) and suppresses finalization; any exception is swallowed.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' From here on, user changes to controls trigger redraws and set HasChanged.
    ''' </summary>
    Private Sub frmAdressverwaltung_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        IsActivated = True
    End Sub

#Region "WriteError"
    ''' <summary>
    ''' Builds "Form &lt;name&gt;, &lt;caller&gt;", adds the exception text when one is given, and
    ''' passes it to the parent's WriteErrorM. Passing Nothing logs a message-only entry, which the
    ''' index checks use. Errors inside logging are swallowed, so a caller's Catch block never
    ''' throws again.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim str As String
        Try
            str = "Form " & Me.Name
            If e Is Nothing Then
                str = str & ", " & Caller
                MyParent.WriteErrorM(str, Nothing)
            Else
                str = str & ", " & Caller & vbNewLine & e.ToString
                MyParent.WriteErrorM(str, e)
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Creates the three Arial 8 pt fonts and the black brush that DrawString needs; they must
    ''' exist before the first DrawImage.
    ''' </summary>
    Friend Sub New()
        Try
            InitializeComponent()

            Font8Normal = New Drawing.Font("Arial", 8.0!, FontStyle.Regular)
            Font8Bold = New Drawing.Font("Arial", 8.0!, FontStyle.Bold)
            Font8BoldItalic = New Drawing.Font("Arial", 8.0!, FontStyle.Bold Or FontStyle.Italic)

            brush = New SolidBrush(Color.Black)

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

#Region "SetMyParent(Wert)"
    '''<summary>SetMyParent(Wert)</summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            ' Must be assigned before the form is shown, because Load reads the parent's DataSet,
            ' language and settings.
            MyParent = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Adds one combo item per row (column Row1L) and chooses the row to show. A null Selected
    ''' counts as True, and a later True row overrides an earlier one. Example: Selected = False,
    ''' True, Null selects index 2. With no selected row, -99 becomes 0. The selection is set in a
    ''' separate Try, so a failure while filling still leaves a selected row.
    ''' </summary>
    Private Sub FillLists()
        Dim i As Integer, SelectedIndex As Integer = -99
        Try
            ' Combo items are added in table order, so a combo index is also a row index
            ' everywhere in this form; after a deletion the list is filled anew.
            lstZ1L.Items.Clear()
            For i = 0 To dt.Rows.Count - 1

                dr = dt.Rows(i)
                lstZ1L.Items.Add(dr("Row1L").ToString)

                If dr("Selected") Is DBNull.Value Then dr("Selected") = True
                If CBool(dr("Selected")) Then SelectedIndex = i
            Next i

        Catch ex As Exception
            WriteError("Sub FillLists(I)", ex)
        End Try

        Try
            If SelectedIndex = -99 Then SelectedIndex = 0

            ' The table must have at least one row here; Load only calls this with rows, and row 0
            ' can never be deleted.
            dr = dt.Rows(SelectedIndex)
            ' A null UseLogo is set to True before the selection handler reads it with CBool.
            If dr("UseLogo") Is DBNull.Value Then dr("UseLogo") = True

            ' Setting the index raises SelectedIndexChanged, which loads the row's fields and
            ' draws the preview.
            lstZ1L.SelectedIndex = SelectedIndex

        Catch ex As Exception
            WriteError("Sub FillLists(II)", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the blank image used when the logo is off. At load it is 300 x 50; after a logo is
    ''' opened it matches FullImage's size. It then shows the customer image's pixel size, or
    ''' nothing when the logo is off. EmptyImage keeps a reference to this bitmap even after bmp is
    ''' reassigned.
    ''' </summary>
    Private Sub InitializeEmptyImage(IsLoad As Boolean)
        Try
            If IsLoad Then
                bmp = New Bitmap(300, 50)
            Else
                bmp = New Bitmap(FullImage.Width, FullImage.Height)
            End If

            If btgr IsNot Nothing Then btgr.Dispose()
            btgr = Graphics.FromImage(bmp)
            btgr.Clear(Color.White)
            EmptyImage = bmp
            If chkNoLogo.Checked Then
                lblPixel.Text = String.Empty
            Else
                lblPixel.Text = MyParent._Customer.Image.Width.ToString(CI) & " x " & MyParent._Customer.Image.Height.ToString(CI) & " px"
            End If

        Catch ex As Exception
            WriteError("Sub InitialzeEmptyImage,IsLoad = " & IsLoad.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The form gets a fixed size (760 x 615, 12 px taller when the parent reports Runs_On_Vista as
    ''' False), and the same size becomes both its minimum and maximum at the end, so it can't be
    ''' resized. The events from the control defaults set here are ignored because IsActivated is
    ''' still False.
    ''' </summary>
    Private Sub frmAdressverwaltung_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim LangList() As String

        Me.Width = 760
        Me.Height = 615
        If Not MyParent.Runs_On_Vista Then Me.Height += 12

        Try
            ' Runs before Set_Text, so the pixel label it fills is cleared again by Set_Text.
            InitializeEmptyImage(True)

            Set_Text()

            cmdSaveAddress.Enabled = False
            cmdBearbeiten.Enabled = False
            cmdDeleteAddress.Enabled = False

            LangList = MyParent._lang.LangList()
            lstLanguage.Items.Clear()
            Dim i As Integer
            For i = 0 To LangList.Length - 1
                lstLanguage.Items.Add(LangList(i))
            Next i

            ' Logo scale in percent from 10 to 150, starting at 100; the slider stays disabled
            ' because page-wide placement is the default.
            TrackBar1.Minimum = 10
            TrackBar1.SmallChange = 1
            TrackBar1.LargeChange = 10
            TrackBar1.Maximum = 150
            TrackBar1.Value = 100

            lblProzent.Text = "100 %"
            TrackBar1.Enabled = False

            rbtImgPage.Checked = True

            ' Works on the parent's DataSet directly, so row edits are visible to the parent
            ' before they are saved to file.
            ds = MyParent.ds_Adresse
            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                FillLists()
                ' The protocol language comes from the parent's software settings, not from the
                ' selected row's Language column.
                lstLanguage.Text = MyParent._Software.Protokollsprache
            End If

            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            SetToolTips()
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size
        Catch ex As Exception
            WriteError("Sub frmAdressverwaltung_Load", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Applies localized captions from the frmAdresse section; it is Friend so the captions can be
    ''' applied again from outside after a language change.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            Me.Text = MyParent._lang.GetLangVal("frmAdresse", "Me.Text")

            GroupBox3.Text = MyParent._lang.GetLangVal("frmAdresse", "GroupBox3")
            GroupBox2.Text = MyParent._lang.GetLangVal("frmAdresse", "GroupBox2")
            GroupBox1.Text = MyParent._lang.GetLangVal("frmAdresse", "GroupBox1")

            Label1.Text = MyParent._lang.GetLangVal("frmAdresse", "Label1")
            Label2.Text = MyParent._lang.GetLangVal("frmAdresse", "Label2")
            Label3.Text = MyParent._lang.GetLangVal("frmAdresse", "Label3")
            Label4.Text = MyParent._lang.GetLangVal("frmAdresse", "Label4")
            chkNoLogo.Text = MyParent._lang.GetLangVal("frmAdresse", "chkNoLogo")

            lblPixel.Text = String.Empty
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each picture box reuses the tooltip text of the matching image-position option.
    ''' </summary>
    Private Sub SetToolTips()
        Try
            ToolTip1.SetToolTip(cmdNewAddress, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdNewAddress"))
            ToolTip1.SetToolTip(cmdBearbeiten, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdBearbeiten"))
            ToolTip1.SetToolTip(cmdSaveAddress, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdSaveAddress"))
            ToolTip1.SetToolTip(cmdDeleteAddress, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdDeleteAddress"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdOK"))
            ToolTip1.SetToolTip(cmdClose, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ToolTip1.SetToolTip(cmdOpenImage, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdOpenImage"))
            ToolTip1.SetToolTip(chkLeft, MyParent._lang.GetLangVal("frmAdressverwaltung", "chkLeft"))
            ToolTip1.SetToolTip(chkCenter, MyParent._lang.GetLangVal("frmAdressverwaltung", "chkCenter"))
            ToolTip1.SetToolTip(chkRight, MyParent._lang.GetLangVal("frmAdressverwaltung", "chkRight"))
            ToolTip1.SetToolTip(rbtImgLeft, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgLeft"))
            ToolTip1.SetToolTip(rbtImgCenter, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgCenter"))
            ToolTip1.SetToolTip(rbtImgRight, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgRight"))
            ToolTip1.SetToolTip(rbtImgPage, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgPage"))
            ToolTip1.SetToolTip(PictureBox1, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgLeft"))
            ToolTip1.SetToolTip(PictureBox2, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgCenter"))
            ToolTip1.SetToolTip(PictureBox3, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgRight"))
            ToolTip1.SetToolTip(PictureBox4, MyParent._lang.GetLangVal("frmAdressverwaltung", "rbtImgPage"))
            ToolTip1.SetToolTip(cmdTestPrint, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdTestPrint"))
            ToolTip1.SetToolTip(cmdRepairDatabase, MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdRepairDatabase"))

        Catch ex As Exception
            WriteError("Sub SetToolTips", ex)
        End Try
    End Sub

#Region "AnsprechpartnerFoto einsetzen"
    ''' <summary>
    ''' Lets the user pick a GIF, JPG or BMP logo. The dialog starts in the last used folder,
    ''' otherwise in the parent's logo folder if it exists, otherwise in the data path. The dialog's
    ''' path and file checks are off, so existence is tested afterwards and a missing file just ends
    ''' the method.
    ''' </summary>
    Private Sub cmdOpenImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenImage.Click

        Dim myImagePath As String = String.Empty

        Try
            Using fd As New OpenFileDialog
                fd.FileName = String.Empty
                fd.CheckPathExists = False
                fd.AddExtension = False
                fd.CheckFileExists = False
                fd.ValidateNames = True

                If LastImagePath = String.Empty Then
                    If Directory.Exists(MyParent.Logo_Save_Path) Then
                        fd.InitialDirectory = MyParent.Logo_Save_Path
                    Else
                        fd.InitialDirectory = frmUVIS.Data_Path
                    End If
                Else
                    fd.InitialDirectory = LastImagePath
                End If

                fd.Title = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog UV/VIS Open")
                fd.Filter = "GIF, JPG, BMP |*.gif; *.jpg; *.bmp"
                fd.FilterIndex = 0

                Dim dlgResult As DialogResult = fd.ShowDialog()

                If dlgResult = Windows.Forms.DialogResult.Cancel Or dlgResult = Windows.Forms.DialogResult.Abort Then
                    Exit Sub
                Else
                    myImagePath = fd.FileName
                    ' Keeps everything before the last backslash, so the next dialog opens in the
                    ' same folder.
                    LastImagePath = myImagePath.Substring(0, myImagePath.LastIndexOf("\", StringComparison.Ordinal))
                End If
            End Using

            If Not File.Exists(myImagePath) Then
                Exit Sub
            End If
            ' Loads a detached copy, so the file isn't kept open.
            FullImage = LoadImageFile(myImagePath)

            ' Resizes the blank image to the new logo's size before the logo becomes the customer
            ' image.
            InitializeEmptyImage(False)

            MyParent._Customer.Image = FullImage
            ' A logo at least as wide as the preview is placed page-wide; a narrower one is
            ' centered. Both start at 100 %. Because IsActivated is True, checking the option
            ' already redraws and sets HasChanged.
            If FullImage.Width >= Pic.Image.Width Then
                rbtImgPage.Checked = True
                TrackBar1.Value = 100
            Else
                rbtImgCenter.Checked = True
                TrackBar1.Value = 100
            End If

            ' Setting the path raises txtImage_TextChanged, which also marks the form as changed.
            txtImage.Text = myImagePath
            DrawImage()

        Catch ex As Exception
            WriteError("Sub cmdOpenImage_Click", ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Closing runs through FormClosing, which may ask to discard unsaved changes.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the fields for a new entry, with centered text and the logo on. The name for column
    ''' Row1L is typed into the combo box's own text, which CheckAddress and SaveDataset read.
    ''' </summary>
    Private Sub cmdNewAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewAddress.Click
        lstZ1L.Text = String.Empty
        txtZ1R.Text = String.Empty
        txtZ2.Text = String.Empty
        txtZ3.Text = String.Empty
        txtImage.Text = String.Empty

        txtZ1R.Enabled = True
        txtZ2.Enabled = True
        txtZ3.Enabled = True
        txtImage.Enabled = True

        cmdBearbeiten.Enabled = False
        cmdOpenImage.Enabled = True

        IsNewAddress = True
        IsChangedAddress = False
        chkCenter.Checked = True
        cmdSaveAddress.Enabled = True

        lstZ1L.Focus()

        chkNoLogo.Checked = False
    End Sub

    ''' <summary>
    ''' Validates the fields and then saves. A new address is appended as the last row and last
    ''' combo item, so the indices stay equal. Example: with 3 rows the new row gets Index 4 and
    ''' combo index 3. An edited address overwrites the selected row. On success the fields are
    ''' locked again and all change flags are cleared, so closing no longer asks. A failed check
    ''' plays a sound after CheckAddress has focused or marked the field.
    ''' </summary>
    Private Sub cmdSaveAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAddress.Click
        Try
            Dim msg As String = String.Empty

            If CheckAddress() Then
                If IsNewAddress Then
                    SaveDataset(True)
                    lstZ1L.Items.Add(lstZ1L.Text)
                    ' Selecting the new item raises the selection handler, which reloads the
                    ' fields from the row just added.
                    lstZ1L.SelectedIndex = lstZ1L.Items.Count - 1
                    msg = "frmAdressverwaltung : User " & MyParent._MN_User.User_Name & " created new address " & lstZ1L.Text
                    MyParent._Writer.Save_Message = msg
                End If

                If IsChangedAddress Then
                    msg = "frmAdressverwaltung : User " & MyParent._MN_User.User_Name & " edited new address " & lstZ1L.Text
                    MyParent._Writer.Save_Message = msg
                    SaveDataset(False)
                End If
                ' Writes the audit text to the parent's log with the numeric arguments it expects.
                MyParent._Log_Writer.WriteLog(msg, 2, 1090)
                DrawImage()

                cmdSaveAddress.Enabled = False
                txtZ1R.Enabled = False
                txtZ2.Enabled = False
                txtZ3.Enabled = False
                txtImage.Enabled = False
                cmdOpenImage.Enabled = False
                cmdBearbeiten.Enabled = True

                IsNewAddress = False
                IsChangedAddress = False
                HasChanged = False
            Else
                System.Media.SystemSounds.Hand.Play()
                Exit Sub
            End If

        Catch ex As Exception
            WriteError("Sub cmdSaveAddress_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected address after a rights check and a confirmation. Index 0 is never
    ''' deletable, matching the disabled buttons for that row. The table is saved right away, and
    ''' the combo box is filled again from the table, so item indices match row indices again.
    ''' </summary>
    Private Sub cmdDeleteAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteAddress.Click

        Try

            Dim I As Integer

            I = lstZ1L.SelectedIndex

            If I > 0 Then

                ' Exits when the parent's ShowNoRights returns True.
                If MyParent.ShowNoRights() Then Exit Sub

                Dim msg As String, Result As Integer

                msg = MyParent._lang.GetLangVal("General", "MessageBox Hinweis")
                Result = MessageBox.Show(MyParent._lang.GetLangVal("frmAdresse", "MessageBoxAdresseLoeschen"), msg, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

                If Result = DialogResult.Yes Then
                    ' Guards against a combo item without a matching row before the row is
                    ' removed.
                    If dt.Rows.Count - 1 >= I Then
                        dr = dt.Rows(lstZ1L.SelectedIndex)
                        msg = "frmAdressverwaltung : User " & MyParent._MN_User.User_Name & " deleted address " & dr("Row1L").ToString

                        MyParent._Writer.Save_Message = msg
                        MyParent._Log_Writer.WriteLog(msg, 2, 1095)

                        dt.Rows.Remove(dr)
                        SaveDataTable()
                    End If

                    FillLists()

                    lstZ1L.Text = String.Empty
                    txtZ1R.Text = String.Empty
                    txtZ2.Text = String.Empty
                    txtZ3.Text = String.Empty
                    txtImage.Text = String.Empty

                Else
                    Exit Sub
                End If
            Else
                System.Media.SystemSounds.Asterisk.Play()
                Exit Sub
            End If

        Catch ex As Exception
            WriteError("Sub cmdDeleteAddress_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Validates, clears the column at ordinal 8 on every row, then saves the current row through
    ''' SaveDataset, which marks it Selected, and closes. A failed check keeps the form open and
    ''' plays a sound.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim i As Integer
        Try
            If CheckAddress() Then
                For i = 0 To dt.Rows.Count - 1
                    dr = dt.Rows(i)
                    dr(8) = False
                Next i

                SaveDataset(False)
                Me.Close()
            Else
                System.Media.SystemSounds.Asterisk.Play()
                Exit Sub
            End If
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Unlocks the current row's fields for editing; on save, SaveDataset writes them back to the
    ''' selected row.
    ''' </summary>
    Private Sub cmdBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBearbeiten.Click
        IsNewAddress = False
        IsChangedAddress = True
        txtZ1R.Enabled = True
        txtZ2.Enabled = True
        txtZ3.Enabled = True
        txtImage.Enabled = True
        cmdOpenImage.Enabled = True
        cmdSaveAddress.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the address table after confirmation. If the address file is missing, the parent
    ''' creates it first. Each row gets UseLogo True, Selected False and a 1-based Index. Rows after
    ''' the first whose image file is missing get UseLogo False. Row 0 is then reset to fixed
    ''' default values, the previously selected row is selected again, and the table is saved.
    ''' Example: rows 0-3, row 2 selected, row 3's image missing: Index 1-4, row 3 without a logo,
    ''' row 2 selected.
    ''' </summary>
    Private Sub cmdRepairDatabase_Click(sender As System.Object, e As System.EventArgs) Handles cmdRepairDatabase.Click

        Try
            Dim Result As Integer = 0, msg As String, FileName As String = String.Empty, AdressPath As String = String.Empty
            Dim myRow As Integer, mySelectedIndex As Integer = -99

            msg = MyParent._lang.GetLangVal("frmAdressverwaltung", "cmdRepairDatabase2")
            Result = MessageBox.Show(msg, MyParent._lang.GetLangVal("General", "MessageBox Frage"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Result = Windows.Forms.DialogResult.No Then Exit Sub

            MyParent._Writer.Save_Message = " --- user " & MyParent._MN_User.User_Name & " starts to repair adress database"

            AdressPath = MyParent.Address_Path
            If Not File.Exists(AdressPath) Then MyParent.InitializeAddress()

            For myRow = 0 To dt.Rows.Count - 1
                dr = dt.Rows(myRow)
                ' When several rows are marked Selected, the last one wins, as in FillLists.
                If dr("Selected") IsNot DBNull.Value AndAlso CBool(dr("Selected")) Then mySelectedIndex = myRow
                dr("UseLogo") = True
                dr("Selected") = False
                dr("Index") = myRow + 1
                FileName = dr("Image").ToString

                If myRow > 0 AndAlso Not File.Exists(FileName) Then
                    MyParent._Writer.Save_Message = " --- row " & myRow.ToString(CI) & " : image " & FileName & " not found, set UseLogo to false"
                    dr("UseLogo") = False
                End If

            Next myRow

            ' Row 0 always gets the built-in letterhead: no image path, centered text (Position
            ' 1), page-wide logo (ImagePosition 3) at 100 %.
            dr = dt.Rows(0)
            dr("Row1L") = "Example Analytics GmbH &amp; Co. KG"
            dr("Row1R") = "Musterstr. 1 • D-12345 Musterstadt • Germany"
            dr("Row2") = "Tel.: +49 (0) 1234 567 0 • Fax: +49 (0) 1234 567 199 • info@analytics.example"
            dr("Row3") = "www.analytics.example"
            dr("Image") = "---"
            dr("Language") = "Deutsch"
            dr("Position") = 1
            dr("ImageSize") = 100
            dr("ImagePosition") = 3

            ' If no row was selected, or row 0 was, row 0 is selected.
            If mySelectedIndex > 0 Then dr = dt.Rows(mySelectedIndex)
            dr("Selected") = True

            SaveDataTable()

            MyParent._Writer.Save_Message = " --- user " & MyParent._MN_User.User_Name & " repaired adress database"

        Catch ex As Exception
            WriteError("Sub cmdRepairDatabase_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The parent's Print_Protocol gets True only when Ctrl alone is held; Ctrl combined with
    ''' another modifier passes False.
    ''' </summary>
    Private Sub cmdTestPrint_Click(sender As System.Object, e As System.EventArgs) Handles cmdTestPrint.Click
        If Control.ModifierKeys = System.Windows.Forms.Keys.Control Then
            MyParent.Print_Protocol(String.Empty, Me.Text, True)
        Else
            MyParent.Print_Protocol(String.Empty, Me.Text, False)
        End If
    End Sub

    ''' <summary>
    ''' Loads the chosen row into the controls and the preview. Because the combo index is used
    ''' directly as the row index, an index beyond the table or -1 is logged and ignored. Edit and
    ''' Delete are enabled only for rows after the first.
    ''' </summary>
    Private Sub lstZ1L_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstZ1L.SelectedIndexChanged
        Try

            If lstZ1L.SelectedIndex > dt.Rows.Count - 1 Then
                System.Media.SystemSounds.Exclamation.Play()
                Me.WriteError("Sub lstZ1L_SelectedIndexChanged : Index > dt.Rows.Count - 1 !!! Index = " & lstZ1L.SelectedIndex.ToString(CI), Nothing)
                Exit Sub
            End If

            If lstZ1L.SelectedIndex = -1 Then
                System.Media.SystemSounds.Exclamation.Play()
                WriteError("Sub lstZ1L_SelectedIndexChanged : Index = -1 !!!", Nothing)
                Exit Sub
            End If

            If lstZ1L.SelectedIndex > 0 Then
                cmdBearbeiten.Enabled = True
                cmdDeleteAddress.Enabled = True
            Else
                cmdBearbeiten.Enabled = False
                cmdDeleteAddress.Enabled = False
            End If

            ' While IsSystem is True, the option and slider handlers neither redraw nor set
            ' HasChanged, so loading a row doesn't count as an edit.
            IsSystem = True

            dr = dt.Rows(lstZ1L.SelectedIndex)
            txtZ1R.Text = dr("Row1R").ToString
            txtZ2.Text = dr("Row2").ToString
            txtZ3.Text = dr("Row3").ToString
            txtImage.Text = dr("Image").ToString

            txtZ1R.Enabled = False
            txtZ2.Enabled = False
            txtZ3.Enabled = False
            txtImage.Enabled = False
            cmdOpenImage.Enabled = False

            ' ImagePosition codes: 0 left, 1 center, 2 right, 3 page-wide; any other value leaves
            ' the options as they were.
            Select Case CInt(dr("ImagePosition"))
                Case 0
                    rbtImgLeft.Checked = True
                Case 1
                    rbtImgCenter.Checked = True
                Case 2
                    rbtImgRight.Checked = True
                Case 3
                    rbtImgPage.Checked = True
            End Select
            ' A stored ImageSize outside 10-150 makes the TrackBar throw, and the Catch below logs
            ' it.
            TrackBar1.Value = CInt(dr("ImageSize"))

            ' A null Position keeps the current text alignment.
            If dr("Position") IsNot DBNull.Value Then
                Select Case CInt(dr("Position"))
                    Case 0
                        chkLeft.Checked = True
                    Case 1
                        chkCenter.Checked = True
                    Case 2
                        chkRight.Checked = True
                End Select
            End If

            ' With the logo on, the row's image file is loaded; if the file is missing, the
            ' built-in letter_head resource is used. The printer's UseLogo follows the row in both
            ' cases.
            If CBool(dr("UseLogo")) Then
                chkNoLogo.Checked = False
                MyParent._Printer.UseLogo = True
                If File.Exists(txtImage.Text.Trim) Then
                    FullImage = LoadImageFile(txtImage.Text.Trim)
                    MyParent._Customer.Image = FullImage
                Else
                    FullImage = My.Resources.Resources.letter_head
                    MyParent._Customer.Image = FullImage
                End If
            Else
                chkNoLogo.Checked = True
                MyParent._Printer.UseLogo = False
            End If

            DrawImage()

            If lstZ1L.SelectedIndex > 0 Then
                cmdBearbeiten.Enabled = True
                cmdDeleteAddress.Enabled = True
            Else
                cmdBearbeiten.Enabled = False
                cmdDeleteAddress.Enabled = False
            End If

            ' IsSystem is cleared here and again after the Catch, so an exception can't leave the
            ' change handlers disabled.
            IsSystem = False

        Catch ex As Exception
            WriteError("Sub lstZ1L_SelectedIndexChanged", ex)
        End Try

        IsSystem = False
        ' Runs with IsSystem already False, so a default alignment applied by CheckButtons redraws
        ' and counts as a change.
        CheckButtons()
    End Sub

    ''' <summary>
    ''' Each alignment handler redraws only when its box becomes checked, but sets HasChanged on
    ''' both checking and unchecking.
    ''' </summary>
    Private Sub chkLeft_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLeft.CheckedChanged
        If Not IsActivated Then Exit Sub
        If IsSystem Then Exit Sub
        If chkLeft.Checked Then DrawImage()
        HasChanged = True
    End Sub

    Private Sub chkCenter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCenter.CheckedChanged
        If IsSystem Then Exit Sub
        If Not IsActivated Then Exit Sub
        If chkCenter.Checked Then DrawImage()
        HasChanged = True
    End Sub

    Private Sub chkRight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRight.CheckedChanged
        If IsSystem Then Exit Sub
        If Not IsActivated Then Exit Sub
        If chkRight.Checked Then DrawImage()
        HasChanged = True
    End Sub

    ''' <summary>
    ''' Left, center and right placement enable the scale slider and show its current percentage.
    ''' </summary>
    Private Sub rbtImgLeft_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtImgLeft.CheckedChanged
        If IsSystem Then Exit Sub
        If Not IsActivated Then Exit Sub
        If rbtImgLeft.Checked Then
            TrackBar1.Enabled = True
            lblProzent.Text = TrackBar1.Value.ToString(CI) & " %"
            DrawImage()
            HasChanged = True
        End If
    End Sub

    Private Sub rbtImgCenter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtImgCenter.CheckedChanged
        If IsSystem Then Exit Sub
        If Not IsActivated Then Exit Sub
        If rbtImgCenter.Checked Then
            TrackBar1.Enabled = True
            lblProzent.Text = TrackBar1.Value.ToString(CI) & " %"
            DrawImage()
            HasChanged = True
        End If
    End Sub

    Private Sub rbtImgRight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtImgRight.CheckedChanged
        If IsSystem Then Exit Sub
        If Not IsActivated Then Exit Sub
        If rbtImgRight.Checked Then
            TrackBar1.Enabled = True
            lblProzent.Text = TrackBar1.Value.ToString(CI) & " %"
            DrawImage()
            HasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Page-wide placement always uses 100 % and locks the slider.
    ''' </summary>
    Private Sub rbtImgPage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtImgPage.CheckedChanged
        If IsSystem Then Exit Sub
        If Not IsActivated Then Exit Sub
        If rbtImgPage.Checked Then
            TrackBar1.Value = 100
            lblProzent.Text = "100 %"
            TrackBar1.Enabled = False
            DrawImage()
            HasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The percent label follows the slider even while IsSystem is True; only the redraw and the
    ''' change flag are skipped.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        If Not IsActivated Then Exit Sub
        lblProzent.Text = TrackBar1.Value.ToString(CI) & " %"
        If IsSystem Then Exit Sub
        DrawImage()
        HasChanged = True
    End Sub

    ''' <summary>
    ''' Switches the customer image between EmptyImage and FullImage before the IsSystem check, so
    ''' loading a row also applies its logo setting; only the redraw and HasChanged depend on
    ''' IsSystem.
    ''' </summary>
    Private Sub chkNoLogo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoLogo.CheckedChanged
        If Not IsActivated Then Exit Sub
        If chkNoLogo.Checked Then
            MyParent._Customer.Image = EmptyImage
            Label5.Visible = False
        Else
            MyParent._Customer.Image = FullImage
            Label5.Visible = True
        End If
        If IsSystem Then Exit Sub
        DrawImage()
        HasChanged = True
    End Sub

    ''' <summary>
    ''' Of the four text boxes, only the image path sets HasChanged; all four call the parent's
    ''' SetControlWindow when non-empty.
    ''' </summary>
    Private Sub txtImage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImage.TextChanged
        If Not IsActivated Then Exit Sub
        If txtImage.Text.Length > 0 Then
            MyParent.SetControlWindow(txtImage)
            HasChanged = True
        End If
    End Sub

    Private Sub txtZ3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZ3.TextChanged
        If Not IsActivated Then Exit Sub
        If txtZ3.Text.Length > 0 Then MyParent.SetControlWindow(txtZ3)
    End Sub

    Private Sub txtZ2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZ2.TextChanged
        If Not IsActivated Then Exit Sub
        If txtZ2.Text.Length > 0 Then MyParent.SetControlWindow(txtZ2)
    End Sub

    Private Sub txtZ1R_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZ1R.TextChanged
        If Not IsActivated Then Exit Sub
        If txtZ1R.Text.Length > 0 Then MyParent.SetControlWindow(txtZ1R)

    End Sub

#Region " private Voids"

    ''' <summary>
    ''' Writes the controls into a new row or into the selected row. A new row gets Index = row
    ''' count + 1 and is added to the table only after all its fields are set. Text alignment is
    ''' stored as 0-2, logo placement as 0-3, and the slider percent as ImageSize. The row is always
    ''' marked Selected. The method then saves the file, fills the customer object and asks the
    ''' parent to refresh the protocol preview.
    ''' </summary>
    Private Sub SaveDataset(ByVal IsNewRow As Boolean)
        Try

            If IsNewRow Then
                dr = dt.NewRow

                dr("Index") = dt.Rows.Count + 1
            Else
                If lstZ1L.SelectedIndex > -1 Then
                    If lstZ1L.SelectedIndex > dt.Rows.Count - 1 Then
                        System.Media.SystemSounds.Exclamation.Play()
                        Me.WriteError("Sub SaveDataset, lstZ1L.SelectedIndex > dt.Rows.Count - 1 !!! Index = " & lstZ1L.SelectedIndex.ToString(CI), Nothing)
                        Exit Sub
                    End If
                    dr = dt.Rows(lstZ1L.SelectedIndex)
                Else
                    System.Media.SystemSounds.Exclamation.Play()
                    WriteError("Sub SaveDataset, lstZ1L.SelectedIndex = -1 !!!", Nothing)
                    Exit Sub
                End If
            End If

            dr("Row1L") = lstZ1L.Text
            dr("Row1R") = txtZ1R.Text
            dr("Row2") = txtZ2.Text
            dr("Row3") = txtZ3.Text
            dr("Image") = txtImage.Text
            dr("Language") = lstLanguage.Text

            ' If no alignment box is checked, Position keeps its old value; CheckAddress rejects
            ' that case before saving.
            If chkLeft.Checked Then dr("Position") = 0
            If chkCenter.Checked Then dr("Position") = 1
            If chkRight.Checked Then dr("Position") = 2
            dr("Selected") = True
            dr("ImageSize") = TrackBar1.Value
            If rbtImgLeft.Checked Then dr("ImagePosition") = 0
            If rbtImgCenter.Checked Then dr("ImagePosition") = 1
            If rbtImgRight.Checked Then dr("ImagePosition") = 2
            If rbtImgPage.Checked Then dr("ImagePosition") = 3

            ' UseLogo is the inverse of the no-logo box; the printer setting follows it.
            If chkNoLogo.Checked Then
                dr("UseLogo") = False
                MyParent._Printer.UseLogo = False
            Else
                dr("UseLogo") = True
                MyParent._Printer.UseLogo = True
            End If

            If IsNewRow Then dt.Rows.Add(dr)

            SaveDataTable()

            FillCustomer()
            MyParent.Protocol_Preview()


        Catch ex As Exception
            WriteError("Sub SaveDataset, IsNewRow = " & IsNewRow.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the address file and writes the whole DataSet as XML with Windows-1252 encoding
    ''' through the parent's writer; errors are logged together with the path.
    ''' </summary>
    Private Sub SaveDataTable()
        Try
            Dim Path As String = MyParent.Address_Path
            If File.Exists(Path) Then File.Delete(Path)

            MyParent._Writer.DS_Save_XML(Path, ds, Encoding.GetEncoding("windows-1252"))
        Catch ex As Exception
            WriteError("Sub SaveDataTable, MyParent.Address_Path = " & MyParent.Address_Path, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the file into a new Bitmap and disposes the original, so Image.FromFile's lock on the
    ''' file is released. The DPI is copied too, because ScaleImage sizes the drawing from it. There
    ''' is no Try, so load errors go to the caller's Catch.
    ''' </summary>
    Private Function LoadImageFile(ByVal FileName As String) As Drawing.Image
        Using img As Drawing.Image = Drawing.Image.FromFile(FileName)
            Dim copy As New Bitmap(img)
            copy.SetResolution(img.HorizontalResolution, img.VerticalResolution)
            Return copy
        End Using
    End Function

    ''' <summary>
    ''' Pushes the current controls into the parent's customer and printer objects, including the
    ''' combo index as the customer index.
    ''' </summary>
    Private Sub FillCustomer()

        Try
            MyParent._Customer.Index = lstZ1L.SelectedIndex
            MyParent._Software.Protokollsprache = lstLanguage.Text
            MyParent._Customer.Z1L = lstZ1L.Text
            MyParent._Customer.Z1R = txtZ1R.Text
            MyParent._Customer.Z2 = txtZ2.Text
            MyParent._Customer.Z3 = txtZ3.Text
            MyParent._Customer.Image_Name = txtImage.Text

            ' Row 0 always uses the built-in letter_head resource; other rows load their image
            ' file or fall back to the resource when it is missing.
            If lstZ1L.SelectedIndex <> 0 Then
                If File.Exists(txtImage.Text.Trim) Then
                    FullImage = LoadImageFile(txtImage.Text.Trim)
                    MyParent._Customer.Image = FullImage
                Else
                    FullImage = My.Resources.Resources.letter_head
                    MyParent._Customer.Image = FullImage
                End If
            Else
                FullImage = My.Resources.Resources.letter_head
                MyParent._Customer.Image = FullImage
            End If


            If chkLeft.Checked Then MyParent._Customer.Position = 0
            If chkCenter.Checked Then MyParent._Customer.Position = 1
            If chkRight.Checked Then MyParent._Customer.Position = 2

            MyParent._Customer.ImageSize = TrackBar1.Value

            If rbtImgLeft.Checked Then MyParent._Customer.ImagePosition = 0
            If rbtImgCenter.Checked Then MyParent._Customer.ImagePosition = 1
            If rbtImgRight.Checked Then MyParent._Customer.ImagePosition = 2
            If rbtImgPage.Checked Then MyParent._Customer.ImagePosition = 3
            ' With the logo off, the blank image replaces whatever image was set above.
            If chkNoLogo.Checked Then
                MyParent._Printer.UseLogo = False
                MyParent._Customer.Image = EmptyImage
            Else
                MyParent._Printer.UseLogo = True
            End If

        Catch ex As Exception
            WriteError("Sub FillCustomer", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first problem, focusing the field or
    ''' marking it red through the parent's SetControlRed. Example: logo on and an image path to a
    ''' missing file on row 2 marks txtImage and returns False. Any exception also counts as a
    ''' failure.
    ''' </summary>
    Private Function CheckAddress() As Boolean
        Try
            If txtZ1R.Text = String.Empty Then
                txtZ1R.Text = " "
            End If
            ' With nothing selected, the check fails unless a new or edited address is in
            ' progress.
            If lstZ1L.SelectedIndex < 0 And Not IsChangedAddress And Not IsNewAddress Then
                lstZ1L.Focus()
                Return False
            End If
            If lstZ1L.Text = String.Empty Then
                lstZ1L.Focus()
                Return False
            End If

            If txtZ2.Text = String.Empty Then
                MyParent.SetControlRed(txtZ2, String.Empty, False)
                Return False
            End If
            If txtZ3.Text = String.Empty Then
                MyParent.SetControlRed(txtZ3, String.Empty, False)
                Return False
            End If

            If txtImage.Text = String.Empty And Not chkNoLogo.Checked Then
                MyParent.SetControlRed(txtImage, String.Empty, False)
                Return False
            End If

            ' Row 0 uses the built-in resource, so only other rows need an existing image file.
            If lstZ1L.SelectedIndex <> 0 Then

                If Not File.Exists(txtImage.Text.Trim) And Not chkNoLogo.Checked Then
                    MyParent.SetControlRed(txtImage, String.Empty, False)
                    Return False
                End If
            End If

            ' At least one text alignment must be chosen.
            If Not chkLeft.Checked And Not chkCenter.Checked And Not chkRight.Checked Then
                chkCenter.Focus()
                Return False
            End If

        Catch ex As Exception
            WriteError("Function CheckAddress", ex)
            Return False
        End Try

        Return True
    End Function

    Private Sub DrawString()
        Try
            If btgr IsNot Nothing Then btgr.Dispose()
            btgr = Graphics.FromImage(Pic.Image)

            Dim x As Single = 0.0!, y As Single = 0.0!
            Dim Width As Single = 0.0!, Text As String

            Text = lstZ1L.Text
            y = Pic.Image.Height - 4.0! * btgr.MeasureString(Text, Font8Bold).Height
            If chkLeft.Checked Then x = 5.0!
            If chkCenter.Checked Then
                Text = lstZ1L.Text & " "
                Width = btgr.MeasureString(Text, Font8Bold).Width
                Text = txtZ1R.Text
                Width += btgr.MeasureString(Text, Font8Normal).Width
                Width = (Pic.Image.Width - Width) / 2.0!
                x = Width
            End If

            If chkRight.Checked Then
                Text = lstZ1L.Text & " "
                Width = btgr.MeasureString(Text, Font8Bold).Width
                Text = txtZ1R.Text
                Width += btgr.MeasureString(Text, Font8Normal).Width
                Width = Pic.Image.Width - 5 - Width
                x = Width
            End If
            Text = lstZ1L.Text
            btgr.DrawString(Text, Font8Bold, brush, x, y) 'Zeile 1L

            ' The right part starts after the width of the left part plus a space.
            x += btgr.MeasureString(Text & " ", Font8Bold).Width
            Text = txtZ1R.Text
            btgr.DrawString(Text, Font8Normal, brush, x, y) 'Zeile 1R

            y = CSng(Pic.Image.Height - 2.5 * btgr.MeasureString(Text, Font8Bold).Height)

            If chkLeft.Checked Then x = 5.0!
            If chkCenter.Checked Then
                Text = txtZ2.Text
                Width = btgr.MeasureString(Text, Font8Normal).Width
                Width = (Pic.Image.Width - Width) / 2.0!
                x = Width
            End If
            If chkRight.Checked Then
                Text = txtZ2.Text
                Width = btgr.MeasureString(Text, Font8Normal).Width
                Width = Pic.Image.Width - 5 - Width
                x = Width
            End If
            Text = txtZ2.Text
            btgr.DrawString(Text, Font8Normal, brush, x, y) 'Zeile 2

            y = Pic.Image.Height - btgr.MeasureString(Text, Font8Bold).Height

            If chkLeft.Checked Then x = 5.0!
            If chkCenter.Checked Then
                Text = txtZ3.Text
                Width = btgr.MeasureString(Text, Font8BoldItalic).Width
                Width = (Pic.Image.Width - Width) / 2.0!
                x = Width
            End If
            If chkRight.Checked Then
                Text = txtZ3.Text
                Width = btgr.MeasureString(Text, Font8BoldItalic).Width
                Width = Pic.Image.Width - 5 - Width
                x = Width
            End If
            Text = txtZ3.Text
            btgr.DrawString(Text, Font8BoldItalic, brush, x, y) ' Zeile 3

        Catch ex As Exception
            WriteError("Sub DrawString", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts a new white bitmap of the picture box's size into the preview and disposes the previous
    ''' one, unless it is EmptyImage, which is still needed for the no-logo case. It then updates
    ''' the pixel-size label from the customer image.
    ''' </summary>
    Private Sub ClearImage()
        Try
            Dim oldImage As Drawing.Image = Pic.Image
            bmp = New Bitmap(Pic.Width, Pic.Height)

            If btgr IsNot Nothing Then btgr.Dispose()
            btgr = Graphics.FromImage(bmp)
            btgr.Clear(Color.White)

            Pic.Image = bmp
            If oldImage IsNot Nothing AndAlso oldImage IsNot EmptyImage Then oldImage.Dispose()

            If chkNoLogo.Checked Then
                lblPixel.Text = String.Empty
            Else
                lblPixel.Text = MyParent._Customer.Image.Width.ToString(CI) & " x " & MyParent._Customer.Image.Height.ToString(CI) & " px"
            End If

        Catch ex As Exception
            WriteError("Sub ClearImage", ex)
        End Try
    End Sub

    ''' <summary>
    ''' If no text alignment is checked, center alignment is checked.
    ''' </summary>
    Private Sub CheckButtons()

        Try
            If Not chkLeft.Checked And Not chkCenter.Checked And Not chkRight.Checked Then chkCenter.Checked = True
            If Not rbtImgLeft.Checked And Not rbtImgCenter.Checked And Not rbtImgRight.Checked And Not rbtImgPage.Checked Then rbtImgCenter.Checked = False
        Catch ex As Exception
            WriteError("Sub CheckButtons", ex)
        End Try


    End Sub

    ''' <summary>
    ''' Redraws the preview: blank background, then the text, then the logo on top at the top edge.
    ''' The logo width is the preview width times the slider percent. Example: preview 400 px wide
    ''' at 50 % gives 200 px; a 600 x 150 logo gets height 0.25 x 400 x 0.5 = 50. Center gives x =
    ''' (400 - 200) / 2 = 100, right gives x = 200, and left and page-wide give x = 0.
    ''' </summary>
    Private Sub DrawImage()

        Try

            ClearImage()
            DrawString()

            Dim imgWidth As Integer = CInt(Pic.Image.Width * TrackBar1.Value / 100.0)
            Dim imgHeight As Integer = CInt(CDbl(MyParent._Customer.Image.Height) / CDbl(MyParent._Customer.Image.Width) * Pic.Image.Width * TrackBar1.Value / 100.0)

            Dim x As Integer = 0, y As Integer = 0
            If rbtImgLeft.Checked = True Then
                x = 0
                y = 0
            End If
            If rbtImgCenter.Checked = True Then
                x = CInt((Pic.Image.Width - imgWidth) / 2.0)
                y = 0
            End If
            If rbtImgRight.Checked = True Then
                x = Pic.Image.Width - imgWidth
                y = 0
            End If
            If rbtImgPage.Checked = True Then
                x = 0
                y = 0
            End If

            Dim Rect As Rectangle = New Rectangle(x, y, imgWidth, imgHeight)
            ScaleImage(btgr, MyParent._Customer.Image, Rect)

        Catch ex As Exception
            WriteError("Sub DrawImage", ex)
        End Try
    End Sub

#Region "ScaleImage(btgr,Img,Rect)"
    ''' <summary>ScaleImage(ByRef grfx As Graphics, ByVal img As Image, ByVal rect As Rectangle)</summary>
    Private Sub ScaleImage(ByRef grfx As Graphics, ByVal img As Image, ByVal rect As Rectangle)

        Try
            ' Converts the pixel size to inches with the image's DPI, then scales so the drawn
            ' width equals rect.Width; rect.Height isn't used. Example: 600 x 150 px at 96 DPI is
            ' 6.25 x 1.5625 in; for 200 px the factor is 32, giving 200 x 50. When horizontal and
            ' vertical DPI differ, the drawn height differs from the pixel aspect ratio.
            Dim MyImageSizeF As SizeF = New SizeF(img.Width / img.HorizontalResolution, img.Height / img.VerticalResolution)
            Dim factor As Single = rect.Width / MyImageSizeF.Width

            MyImageSizeF.Width = MyImageSizeF.Width * factor
            MyImageSizeF.Height = MyImageSizeF.Height * factor

            ' Graphics.DrawImage with explicit width and height stretches the image to exactly
            ' that size.
            grfx.DrawImage(img, CSng(rect.X), CSng(rect.Y), MyImageSizeF.Width, MyImageSizeF.Height)
            grfx.DrawImage(img, CSng(rect.X), CSng(rect.Y), MyImageSizeF.Width, MyImageSizeF.Height)

        Catch ex As Exception
            WriteError("Sub ScaleImage, rect = " + rect.ToString, ex)
        End Try
    End Sub
#End Region

#End Region

End Class
