' Fills a lot list from the names of the files in the parent's NanoCheck folder, a month list from
' 01 to 12 and a year list from 2007 to 2030, and captions the form through the parent's language
' lookup. The constructor creates the DataSet and DataTable with the invariant locale. Load then
' sizes the window, calls Set_Text, fills the lists and enables controls by what it found.
' MyParent must be assigned through SetMyParent before Load runs, since Load, Set_Text and
' WriteError all read it. CleanUp releases the data objects and resets the flags and references.
Option Strict On
Option Explicit On 

Partial Friend Class frmNanocheck
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two rows of eight boxes each, headed by Label6 and Label5, which Set_Text captions as "Delta
    ''' 1" and "Delta 2".
    ''' </summary>
    Public WithEvents txtDelta1_8 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta1_7 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta1_6 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta1_5 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta1_4 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta1_3 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta1_2 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta1_1 As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents txtDelta2_8 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta2_7 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta2_6 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta2_5 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta2_4 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta2_3 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta2_2 As System.Windows.Forms.TextBox
    Public WithEvents txtDelta2_1 As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label

    'Daten****************************************************************************************
    ''' <summary>
    ''' Invariant culture, so the data locale and the year texts do not change with the user's
    ''' regional settings.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' These three flags start False and CleanUp resets them to False.
    ''' </summary>
    Private IsNewCheck As Boolean = False
    Private IstAbgelaufen As Boolean = False
    Private IstBeipackzettel As Boolean = False

    ''' <summary>
    ''' Becomes True in the Shown handler and goes back to False in CleanUp, so it is False for the
    ''' whole of Load.
    ''' </summary>
    Private IsActivated As Boolean = False

    'Subs*****************************************************************************************
    Private Sub CleanUp()
        ' Each object is disposed and then set to Nothing, so a second call skips it. After this,
        ' MyParent is Nothing, so any later WriteError call fails inside its own Try and the error
        ' is dropped.
        Try
            'Objekt freigeben
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            row = Nothing

            IsNewCheck = False
            IstAbgelaufen = False
            IstBeipackzettel = False

            IsActivated = False

            MyParent = Nothing
            CI = Nothing

        Catch ex As Exception
            WriteError("Sub CleanUP", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Dispose(True) and suppresses finalization, and swallows any exception either call
    ''' raises.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            'schlucken
        End Try
    End Sub

    ''' <summary>
    ''' The text combines the form name, the caller label and the full exception text, and the
    ''' exception is passed along with it.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrString As String = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            Me.MyParent.WriteErrorM(ErrString, e)
        Catch ex As Exception
            'Schlucken
        End Try
    End Sub
    Friend Sub Set_Text()
        Try
        ' The input boxes are emptied before the captions are set, so each call starts from blank
        ' fields.
        txtWL1.Text = String.Empty
        txtWL2.Text = String.Empty
        txtWL3.Text = String.Empty
        txtWL4.Text = String.Empty
        txtWL5.Text = String.Empty
        txtWL6.Text = String.Empty
        txtWL7.Text = String.Empty
        txtWL8.Text = String.Empty
        txtLOT2.Text = String.Empty
        txtDate.Text = String.Empty

        ' Each caption is looked up by section and key. Label2 takes its key from the General
        ' section and cmdAll takes its key from the frmIQK section.
        Label3.Text = MyParent._lang.GetLangVal("frmNanocheck", "See")
        Label4.Text = MyParent._lang.GetLangVal("frmNanocheck", "Auswertebogen")
        Label1.Text = MyParent._lang.GetLangVal("frmNanocheck", "Label1")
        Label2.Text = MyParent._lang.GetLangVal("General", "Haltbar")
        Label9.Text = MyParent._lang.GetLangVal("frmNanocheck", "Sample1")
        Label10.Text = MyParent._lang.GetLangVal("frmNanocheck", "Sample2")

        ' These captions and the INTERNET button text are fixed and are not translated.
        Label6.Text = "Delta 1"
        Label5.Text = "Delta 2"

        GroupBox1.Text = MyParent._lang.GetLangVal("frmNanocheck", "GroupBox1")
        GroupBox2.Text = MyParent._lang.GetLangVal("frmNanocheck", "GroupBox2")
        GroupBox3.Text = MyParent._lang.GetLangVal("frmNanocheck", "GroupBox3")


        Me.Text = MyParent._lang.GetLangVal("frmNanocheck", "Me.Text")
        cmdInternet.Text = "INTERNET"
        cmdBeipackzettel.Text = MyParent._lang.GetLangVal("frmNanocheck", "Button2")
        cmdAll.Text = MyParent._lang.GetLangVal("frmIQK", "AlleUser")
        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub

    'Form******************************************************************************************
    Private Sub frmNanocheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 735
        Me.Height = 460

        If Not MyParent.Runs_On_Vista Then Me.Height += 12

        ' The list stays disabled unless at least one file name is added below.
        lstLots.Enabled = False
        Set_Text()
        GroupBox2.Enabled = False
        Dim temp() As String = Nothing
        Try
            Dim strPath As String
            Dim lngIndex As Integer
            Dim strLot As String
            Dim i As Integer

            strPath = MyParent.NanoCheck_Path

            ' Returns full paths for the files directly in that folder, which is why the name is
            ' cut after the last backslash.
            temp = System.IO.Directory.GetFiles(strPath)

            If temp IsNot Nothing Then
                ' An upper bound of -1 means the folder holds no files.
                If Not (temp.GetUpperBound(0) = - 1) Then
                    strLot = String.Empty
                    For i = 0 To temp.GetUpperBound(0)
                        ' The lot is the file name after the last "\", cut before its first dot
                        ' and after its first "_". For example, "C:\Check\NC_0815.txt" gives
                        ' "0815". A name without "_" keeps the whole part before the dot, and
                        ' a name without a dot is not cut there.
                        lngIndex = temp(i).LastIndexOf("\", StringComparison.Ordinal)
                        strLot = temp(i).Substring(lngIndex + 1)
                        lngIndex = strLot.IndexOf(".", StringComparison.Ordinal)
                        If lngIndex >= 0 Then strLot = strLot.Substring(0, lngIndex)
                        lngIndex = strLot.IndexOf("_", StringComparison.Ordinal)
                        strLot = strLot.Substring(lngIndex + 1)
                        lstLots.Items.Add(strLot)
                    Next i
                End If
            End If

            If lstLots.Items.Count > 0 Then
                lstLots.Enabled = True
            End If
           

            For u As Integer = 1 To 12
                ' The "00" format pads to two digits, so 1 gives "01" and 12 gives "12".
                lstMonth.Items.Add(Format(u, "00"))
            Next u
            lstMonth.Text = String.Empty


            ' This adds 24 entries, 2007 through 2030, formatted with the invariant culture.
            For z As Integer = 2007 To 2030
                lstYear.Items.Add(z.ToString(CI).Trim)
            Next z
            lstYear.Text = String.Empty

            lstLots2.Enabled = False
            cmdAll.Enabled = False

            ' The check runs once, during Load. If the network becomes available later, the button
            ' does not change.
            If My.Computer.Network.IsAvailable = False Then
                cmdInternet.Enabled = False
            End If

            ' Setting both limits to the current size stops the user from resizing the window.
            MinimumSize = Size
            MaximumSize = Size

        Catch ex As Exception
            WriteError("Sub Form_Load", ex)
        Finally
            temp = Nothing
            temp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Field initializers have already run before this body, so CI is set when it is given as the
    ''' locale of both data objects.
    ''' </summary>
    Friend Sub New()
        Try
            InitializeComponent()

            ' InitializeComponent is called first so the controls exist. The data objects are
            ' created here, and CleanUp disposes them.
            ds = New DataSet()
            ds.Locale = CI

            dt = New DataTable()
            dt.Locale = CI

        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This sets the parent that the form uses for paths, language texts and error reporting.
    ''' Assign it before the form is loaded.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Private Sub frmNanocheck_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        IsActivated = True
    End Sub

    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        ' Empties the first NanoWL entry of the parent's reference test values before closing.
        ' Closing the form any other way does not pass through here.
        MyParent._Ref_Test_Values.NanoWL(0) = String.Empty
        Me.Close()
    End Sub
End Class
