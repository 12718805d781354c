' Wraps a caller-supplied PrintDocument in either a print preview dialog or a printer-selection
' dialog, then writes the outcome to the parent form's message writer. Orientation, document name
' and the preview choice are fixed in the constructor. The parent must be assigned through
' SetMyParent before a document is passed in, because assigning Print_Document opens the modal
' dialog at once and then logs through the parent. After the dialog closes, Print_Result holds its
' result.
Imports System.Drawing.Printing

Friend Class clsPrintDialog

    Implements IDisposable

#Region "Felder"

    ''' <summary>
    ''' Dispose only sets this flag; nothing else is released here.
    ''' </summary>
    Private disposed As Boolean = False
    Private MyParent As frmUVIS = Nothing
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    Private Result As DialogResult = DialogResult.None
    ''' <summary>
    ''' Copies and printer name are read from the document's printer settings after the dialog
    ''' closes and are used only for the log line.
    ''' </summary>
    Private Kopien As Integer = 1
    Private Druckername As String = String.Empty
    Private doc As PrintDocument = Nothing
    Private ShowPreview As Boolean = True
    Private Landscape As Boolean = False
    Private DocName As String = String.Empty

#End Region

#Region "Methoden, Eigenschaften"

    Friend ReadOnly Property Print_Result() As DialogResult
        Get
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Assigning a non-null document shows the dialog synchronously, so the caller resumes only
    ''' after the user closes it. Assigning Nothing just clears the stored document.
    ''' </summary>
    Friend WriteOnly Property Print_Document() As PrintDocument
        Set(ByVal value As PrintDocument)
            doc = value
            If doc IsNot Nothing Then
                If ShowPreview Then
                    Me.PrintToPreview(doc)
                Else
                    Me.PrintToPrinter(doc)
                End If
            End If
        End Set
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    disposed = True
                End If
            End If
            disposed = True
        Catch ex As Exception
            WriteError("Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the class and caller name to the exception text. Any failure in here, such as
    ''' MyParent not yet being set, is discarded, so error reporting never throws.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim fehler As String = "Class clsPrintDialog, " & Caller & ControlChars.NewLine & e.ToString
            MyParent.WriteErrorM(fehler, e)
        Catch exc As Exception
        End Try
    End Sub

    Friend Sub New(ByVal IsLandscape As Boolean, ByVal Doc_Name As String, ByVal Show_Preview As Boolean)
        MyBase.New()
        Try
            ShowPreview = Show_Preview
            Landscape = IsLandscape
            DocName = Doc_Name
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Page ranges, current page and selection are turned off, which leaves only all pages or print
    ''' to file. Copies and printer name are read even when the user cancels.
    ''' </summary>
    Private Sub PrintToPrinter(ByRef MyDoc As PrintDocument)
        Try
            Using PrintD As New PrintDialog
                With PrintD
                    .Document = MyDoc
                    ' Orientation and name are written into the document itself, so they stay on
                    ' the PrintDocument after this dialog is disposed.
                    .Document.DefaultPageSettings.Landscape = Landscape
                    .Document.DocumentName = DocName
                    .AllowSomePages = False
                    .AllowCurrentPage = False
                    .AllowPrintToFile = True
                    .AllowSelection = False
                    Result = .ShowDialog
                    Kopien = .PrinterSettings.Copies
                    Druckername = .PrinterSettings.PrinterName
                End With       'printD
                WriteResult()
            End Using '    PrintD
        Catch ex As Exception
            WriteError("Sub PrintToPrinter", ex)
        End Try
    End Sub

    Private Sub PrintToPreview(ByRef MyDoc As PrintDocument)
        Try
            Using PrintPreview As New PrintPreviewDialog
                With PrintPreview
                    .UseAntiAlias = True
                    .Document = MyDoc
                    .Document.DefaultPageSettings.Landscape = Landscape
                    .Document.DocumentName = DocName
                    Result = .ShowDialog
                    Druckername = doc.PrinterSettings.PrinterName
                    Kopien = MyDoc.PrinterSettings.Copies
                End With '    PrintPreview
                WriteResult()
            End Using  ' PrintPreview
        Catch ex As Exception
            WriteError("Sub PrintToPreview", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel or Abort writes the abort line, and any other result, including OK, is logged as
    ''' printed. For example, Kopien = 2, DocName "A" and printer "P" give "   --- 2 copies of
    ''' protocol A printed on P".
    ''' </summary>
    Private Sub WriteResult()
        If (Result = DialogResult.Cancel Or Result = DialogResult.Abort) Then
            MyParent._Writer.Save_Message = "   --- print of protocol " & DocName & " aborted, result =  " & Result.ToString
        Else
            MyParent._Writer.Save_Message = "   --- " & Kopien.ToString(CI) & " copies of protocol " & DocName & " printed on " & Druckername
        End If
    End Sub

#End Region

End Class
