' Shows a block of text in a fixed-size window and lets the user print, copy or save it through
' helpers on a parent frmUVIS form. The caller sets SetMyParent before the form loads, because
' Load, Set_Text, the button handlers and WriteError all go through MyParent. Text is handed in
' through Get_Inhalt. Print and copy use the current selection when there is one, and otherwise
' the stored Inhalt. When Is_LIMS is set, the close button sets a DialogResult instead of calling
' Close, and closing deletes the file given by Info_Path if it exists.
Imports System.Text
Imports System.IO
Imports System.Media
Imports System.Windows.Forms

Friend Class frmAnzeige
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Supplies language texts, printing, the writer, GUIDs and error logging, so a Nothing here
    ''' makes every handler fail into WriteError.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    ''' <summary>
    ''' Only tested for Nothing in cmdClose_Click, to choose between OK and Abort.
    ''' </summary>
    Private MyParent2 As frmDBLIMS = Nothing
    ''' <summary>
    ''' Kept apart from txtAnzeige.Text, because printing without a selection, copying and saving
    ''' all read this value and not the box.
    ''' </summary>
    Private Inhalt As String = String.Empty
    Private InfoPfad As String = String.Empty
    Private IsLIMS As Boolean = False
#Region " Properties "
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    Friend Property SetMyParent2() As frmDBLIMS
        Get
            Return MyParent2
        End Get
        Set(ByVal Value As frmDBLIMS)
            MyParent2 = Value
        End Set
    End Property

    Friend WriteOnly Property Is_LIMS() As Boolean
        Set(ByVal Value As Boolean)
            IsLIMS = Value
        End Set
    End Property

    Friend Property Get_Inhalt() As String
        Get
            Return Inhalt
        End Get
        Set(ByVal Value As String)
            Inhalt = Value
            ' An empty value is stored but leaves the box untouched, so old text can stay visible
            ' while print, copy and save see nothing to work on.
            If Not Inhalt = String.Empty Then
                txtAnzeige.Text = Inhalt
                ' Leaves the caret at the start with no selection, so print and copy default to
                ' the whole text rather than a selection.
                txtAnzeige.SelectionStart = 0
                txtAnzeige.SelectionLength = 0
                txtAnzeige.DeselectAll()
            End If
        End Set
    End Property

    Friend WriteOnly Property Info_Path() As String
        Set(ByVal Value As String)
            InfoPfad = Value
        End Set
    End Property
#End Region

    Private Sub frmAnzeige_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not Me.IsDisposed Then
                txtAnzeige.Text = String.Empty

                ' Aus der Anzeige komplett raus, also wenn die Datei
                ' IMMER gelöscht werden soll...
                If InfoPfad.Length > 0 Then
                    If File.Exists(InfoPfad) Then
                        Try
                            File.Delete(InfoPfad)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Sub frmAnzeige_FormClosing", ex)
        End Try
    End Sub

#Region " Cleanup "
    Private Sub CleanUp()
        Try
            MyParent2 = Nothing
            Inhalt = Nothing
            InfoPfad = Nothing
            ' Assigning Nothing to a Boolean resets it to False.
            IsLIMS = Nothing
            MyParent = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Calls Dispose(True) and suppresses finalization, and swallows any exception from either
    ''' call.
    ''' </summary>
    Public Overloads Sub Dispose()
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Fehler- Handling "
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Dim sX As String

        Try
            ' The message is the form name and caller on the first line, followed by the full
            ' exception text.
            sX = "Form " & Me.Name & ", " & Caller & vbNewLine & e.ToString
            ' If MyParent is Nothing or WriteErrorM throws, the error is silently lost.
            MyParent.WriteErrorM(sX, e)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Initialisierungen "
    Friend Sub New()

        MyBase.New()

        Try
            'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()
        Catch ex As Exception
            ' MyParent is still Nothing during construction, so a failure here cannot be reported.
            WriteError("Sub New", ex)
        End Try

    End Sub

    Private Sub frmAnzeige_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form size is fixed at 955 × 540, with 12 pixels added when the parent reports it
            ' is not running on Vista, giving 552.
            Me.Width = 955
            Me.Height = 540
            If Not MyParent.Runs_On_Vista Then
                Me.Height = Me.Height + 12
            End If


            ToolTip1.InitialDelay = 500
            ToolTip1.ReshowDelay = 100
            ToolTip1.AutoPopDelay = 5000

            Set_Text()

            ' Equal minimum and maximum sizes stop the user from resizing the form.
            Me.MinimumSize = Me.Size
            Me.MaximumSize = Me.Size


        Catch ex As Exception
            WriteError("Sub frmAnzeige_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Friend, so it can be called again after load to refresh the caption and tooltips from the
    ''' language table.
    ''' </summary>
    Friend Sub Set_Text()
        Try
            ' Sprachabhängige Texte laden...
            Me.Text = MyParent._lang.GetLangVal("frmAnzeige", "Me.Text")

            ToolTip1.SetToolTip(cmdClose, MyParent._lang.GetLangVal("General", "CloseWindow"))
            ' The print tooltip is two language entries joined with no separator.
            ToolTip1.SetToolTip(cmdPrint, MyParent._lang.GetLangVal("General", "PrintProtocol") & MyParent._lang.GetLangVal("General", "Preview"))
            ToolTip1.SetToolTip(cmdSaveReport, MyParent._lang.GetLangVal("frmStandard", "ToolTipSave"))
            ToolTip1.SetToolTip(cmdCopy, MyParent._lang.GetLangVal("frmStandard", "ToolTipCopy"))


        Catch ex As Exception
            WriteError("Sub Set_Text", ex)
        End Try
    End Sub
#End Region

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Neu: DialogResult = OK, wenn MyParent2 ILS ==> Der Aufrufer soll mitkriegen,
        ' ob die Selektion verändert und geschlossen wurde, oder nicht....

        If IsLIMS Then
            If Not MyParent2 Is Nothing Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            If Not txtAnzeige.SelectedText = String.Empty Then
                ' ModifierKeys equals Keys.Control only when Ctrl alone is held. Ctrl+Shift, for
                ' example, passes False.
                If Control.ModifierKeys = Keys.Control Then
                    MyParent.Print_Protocol(txtAnzeige.SelectedText, Me.Text, True)
                Else
                    MyParent.Print_Protocol(txtAnzeige.SelectedText, Me.Text, False)
                End If
                txtAnzeige.DeselectAll()
            Else
                ' Both the box and Inhalt must be non-empty; And evaluates both sides.
                If Not txtAnzeige.Text = String.Empty And Not Inhalt = String.Empty Then
                    If Control.ModifierKeys = Keys.Control Then
                        MyParent.Print_Protocol(Inhalt, Me.Text, True)
                    Else
                        MyParent.Print_Protocol(Inhalt, Me.Text, False)
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError("Sub cmdPrint_Click", ex)
        End Try
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Try
            Dim sX As String = String.Empty

            ' Aktuellen Text kopieren...


            If Not txtAnzeige.SelectedText = String.Empty Then
                sX = String.Empty
                ' With UseGUID on, a line "Document ID : " plus a GUID from the parent is added to
                ' the copied text.
                If MyParent._Printer.UseGUID Then
                    sX = vbNewLine & "Document ID : " & MyParent.WriteGUID("ViewWindowToClipboard", String.Empty)
                End If
                If txtAnzeige.SelectedText.Length > 0 Then Clipboard.SetText(txtAnzeige.SelectedText & sX)
            Else
                If Not txtAnzeige.Text = String.Empty And Not Inhalt = String.Empty Then
                    Dim sText As String = Inhalt
                    If MyParent._Printer.UseGUID Then
                        sText &= vbNewLine & "Document ID : " & MyParent.WriteGUID("ViewWindowToClipboard", String.Empty)
                    End If

                    If sText.Length > 0 Then Clipboard.SetText(sText)
                End If
            End If

        Catch ex As Exception
            WriteError("Sub cmdCopy_Click", ex)
        End Try
    End Sub

    Private Sub cmdSaveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveReport.Click
        Try

            ' Beeps and stops when either the box or Inhalt is empty.
            If txtAnzeige.Text = String.Empty Or Inhalt = String.Empty Then
                SystemSounds.Hand.Play()

                Exit Sub
            End If

            Dim Title As String = MyParent._lang.GetLangVal("frmBericht", "SaveReport")

            Dim Filter As String = MyParent._lang.GetLangVal("frmUVIS", "SaveFileDialog Filter TXT")
            Dim DefaultExt As String = "*.txt"

            ' The save dialog starts in the remembered Anzeige_Save_Path folder.
            Dim pRes As frmUVIS.OpenPathResult = MyParent._Writer.GetSavePath(Title, Filter, DefaultExt, MyParent.Anzeige_Save_Path, "", 0, False)

            If pRes.Result = DialogResult.OK Then
                ' An OK result with an empty path is treated as an error: it beeps and saves
                ' nothing.
                If pRes.Path = String.Empty Then SystemSounds.Hand.Play() : Exit Sub
                MyParent.Anzeige_Save_Path = IO.Path.GetDirectoryName(pRes.Path)

                ' FileMode.Create overwrites an existing file, and the text is written as
                ' windows-1252.
                MyParent._Writer.SaveText(Inhalt, pRes.Path, FileMode.Create, Encoding.GetEncoding("windows-1252"))
                ' Replaces the folder set from the dialog path with the writer's Last_Path after
                ' saving, and also records the last file name and path on the parent.
                MyParent.Anzeige_Save_Path = MyParent._Writer.Last_Path
                MyParent.Last_File_Name = MyParent._Writer.Last_File
                MyParent.Last_File_Path = MyParent._Writer.Last_Path

            End If

        Catch ex As Exception
            WriteError("Sub cmdSaveReport_Click", ex)
        End Try
    End Sub
End Class
