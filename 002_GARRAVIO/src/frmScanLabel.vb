''' <summary>
''' Modal dialog of the scan window for the text, font, size, colour and orientation of a scan
''' label. OK hands the values to the calling frmScan through its setters Label_Text, F_Name,
''' F_Size, F_Style, F_Color, F_Vertical and F_Deleted and returns DialogResult.OK; the delete
''' button sets F_Deleted and also returns OK; cancel or closing the window returns
''' DialogResult.Cancel and hands nothing back.
''' </summary>
Friend Class frmScanLabel

    Private MyParent As frmUVIS = Nothing
    Private Caller As frmScan = Nothing

    Private CI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ' Without Set_Font a new label gets the program's default label font, Arial 7 regular.
    Private LabelFontName As String = "Arial"
    Private LabelFontStyle As FontStyle = FontStyle.Regular
    Private LabelColor As Color = Color.Black
    Private FixedLabel As Boolean = False

    Friend Sub New()
        Try
            InitializeComponent()
            ' Set here and not in Load, because the caller may choose a size before ShowDialog.
            lstSize.SelectedIndex = lstSize.FindStringExact("7")
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

#Region "Properties"
    ''' <summary>
    ''' MyParent must be set before the form loads, because Load uses it for the texts.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    ''' <summary>
    ''' The scan window that receives the label values.
    ''' </summary>
    Friend WriteOnly Property Set_Caller() As frmScan
        Set(ByVal Value As frmScan)
            Caller = Value
        End Set
    End Property

    Friend WriteOnly Property Set_Color() As Color
        Set(ByVal Value As Color)
            LabelColor = Value
            cmdFarbe.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes name and style of the label's font and selects its size in lstSize.
    ''' </summary>
    Friend WriteOnly Property Set_Font() As Font
        Set(ByVal Value As Font)
            LabelFontName = Value.Name
            LabelFontStyle = Value.Style
            SelectSize(Value.SizeInPoints)
        End Set
    End Property

    ''' <summary>
    ''' True for a label that marks a fixed point of the scan (the caller writes it with that point
    ''' as its fixed position).
    ''' </summary>
    Friend Property Is_Fixed_Label() As Boolean
        Get
            Return FixedLabel
        End Get
        Set(ByVal Value As Boolean)
            FixedLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' The text offered for a fixed label, e.g. "450.0 nm / 0.123 Abs".
    ''' </summary>
    Friend WriteOnly Property Set_Fixed_String() As String
        Set(ByVal Value As String)
            txtBeschriftung.Text = Value
        End Set
    End Property
#End Region

    Private Sub frmScanLabel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Me.Text and Label1 are set by the caller.
            rbtWaagerecht.Text = MyParent._lang.GetLangVal("frmScanLabel", "rbtWaagerecht")
            rbtSenkrecht.Text = MyParent._lang.GetLangVal("frmScanLabel", "rbtSenkrecht")

            ToolTip1.SetToolTip(lstSize, MyParent._lang.GetLangVal("frmScanLabel", "lstSize"))
            ToolTip1.SetToolTip(cmdFont, MyParent._lang.GetLangVal("frmScanLabel", "cmdFont"))
            ToolTip1.SetToolTip(cmdFarbe, MyParent._lang.GetLangVal("frmScanLabel", "cmdFarbe"))
            ToolTip1.SetToolTip(cmdDelete, MyParent._lang.GetLangVal("frmScanLabel", "cmdDelete"))
            ToolTip1.SetToolTip(cmdOK, MyParent._lang.GetLangVal("frmScanLabel", "cmdOK"))
            ToolTip1.SetToolTip(cmdAbbrechen, MyParent._lang.GetLangVal("General", "Abbrechen"))

            ' The scan window hides the mouse pointer over its picture box; the dialog needs it.
            Caller.ShowCursor()
        Catch ex As Exception
            WriteError("Sub frmScanLabel_Load", ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            With Caller
                .Label_Text = txtBeschriftung.Text
                .F_Name = LabelFontName
                .F_Size = CSng(Val(lstSize.Text))
                .F_Style = Get_Style_Number(LabelFontStyle)
                .F_Color = LabelColor
                .F_Vertical = rbtSenkrecht.Checked
                .F_Deleted = False
            End With

            ' Setting DialogResult closes the modal window and hands the result to ShowDialog.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteError("Sub cmdOK_Click", ex)
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Try
            Caller.F_Deleted = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteError("Sub cmdDelete_Click", ex)
        End Try
    End Sub

    Private Sub cmdFarbe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFarbe.Click
        Try
            Using cd As New ColorDialog()
                cd.SolidColorOnly = True
                cd.Color = LabelColor
                ' Cancel leaves the colour as it is.
                If cd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Try
                LabelColor = cd.Color
                cmdFarbe.BackColor = cd.Color
            End Using
        Catch ex As Exception
            WriteError("Sub cmdFarbe_Click", ex)
        End Try
    End Sub

    Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click
        Try
            Using fd As New FontDialog(), f As New Font(LabelFontName, CSng(Val(lstSize.Text)), LabelFontStyle, GraphicsUnit.Point)
                fd.ShowEffects = True
                fd.Font = f
                ' Cancel leaves the font as it is.
                If fd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Try
                LabelFontName = fd.Font.Name
                LabelFontStyle = fd.Font.Style
                SelectSize(fd.Font.SizeInPoints)
            End Using
        Catch ex As Exception
            WriteError("Sub cmdFont_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the size in lstSize; a size the list does not hold is added to it.
    ''' </summary>
    Private Sub SelectSize(ByVal Size As Single)
        Dim s As String = Math.Round(Size, 1).ToString(CI)
        Dim idx As Integer = lstSize.FindStringExact(s)
        If idx < 0 Then idx = lstSize.Items.Add(s)
        lstSize.SelectedIndex = idx
    End Sub

    ''' <summary>
    ''' Number of the style as frmScan.F_Style reads it: 0 regular, 1 bold, 2 italic, 3 underline,
    ''' 4 strikeout, 5 bold and italic.
    ''' </summary>
    Private Shared Function Get_Style_Number(ByVal Style As FontStyle) As Integer
        If (Style And FontStyle.Bold) <> 0 AndAlso (Style And FontStyle.Italic) <> 0 Then Return 5
        If (Style And FontStyle.Bold) <> 0 Then Return 1
        If (Style And FontStyle.Italic) <> 0 Then Return 2
        If (Style And FontStyle.Underline) <> 0 Then Return 3
        If (Style And FontStyle.Strikeout) <> 0 Then Return 4
        Return 0
    End Function

    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim MyErrorText As String

        Try
            MyErrorText = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString

            MyParent.WriteErrorM(MyErrorText, e)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CleanUp()
        Try
            MyParent = Nothing
            Caller = Nothing
            CI = Nothing
        Catch ex As Exception

        End Try

    End Sub

End Class
