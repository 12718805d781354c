' Shrinks or grows the fonts of a control collection and all nested child controls by the factor
' 96 divided by the screen's horizontal resolution given to the constructor. ResizeFonts walks the
' collection recursively and uses the shared ParentScaled flag to tell whether it is inside an
' already scaled container. Errors go through WriteError to the form set with SetMyParent, so that
' property must be assigned before errors can be reported.
Option Strict On
Imports System.Globalization.CultureInfo
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Friend Class clsChangeFormFontsSize : Implements IDisposable
    Private MyParent As frmUVIS = Nothing 'frmUVIS
    Private disposed As Boolean = False
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Set in New to 96 / resolution, so 120 DPI gives 0.8 and 96 DPI gives 1; Dispose resets it to
    ''' 0.
    ''' </summary>
    Private CropFactor As Single = 0
    Private ScreenXRes As Single = 96
    ''' <summary>
    ''' True only while ResizeFonts is recursing into a container's children.
    ''' </summary>
    Private ParentScaled As Boolean = False

    'Dispose override zelf geschreven
    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    ' class properties
    Friend ReadOnly Property Screen_X_Res() As Single
        Get
            Return ScreenXRes
        End Get
    End Property

    ' class implementation of IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Dim ErrMsg As String
        Try
            If Not (disposed) Then
                If disposing Then
                    Try
                        CropFactor = 0
                        disposed = True
                    Catch exi As Exception

                    End Try
                End If
            End If
            ' Marks the object disposed whether or not disposing is True.
            disposed = True
        Catch ex As Exception
            ErrMsg = "Overridable Overloads Sub Dispose, disposing = " & disposing.ToString
            WriteError(ErrMsg, ex)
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

    ' writes error message
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim ErrMsg As String
            ErrMsg = "Class clsChangeFormFontsSize, " & Caller & vbCrLf & e.ToString
            ' If SetMyParent was never assigned this call throws, and the empty Catch drops the
            ' message.
            MyParent.WriteErrorM(ErrMsg, e)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub New(ByVal Screens_X_Res As Single)
        'constructor
        Try
            CropFactor = 96 / Screens_X_Res
            ScreenXRes = Screens_X_Res
        Catch ex As Exception
            WriteError("Sub New, Screens_X_Res = " & Screens_X_Res.ToString(CI), ex)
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
    ''' FormText is used only in error messages.
    ''' </summary>
    Friend Sub ResizeFonts(ByRef iCollection As Control.ControlCollection, ByVal FormText As String)
        Try
            Dim i As Control

            For Each i In iCollection
                Try
                    Dim GdiVerticalFont As Boolean = i.Font.GdiVerticalFont
                    Dim GdiCharSet As Byte = i.Font.GdiCharSet
                    Dim iUnit As System.Drawing.GraphicsUnit = i.Font.Unit
                    Dim iStyle As System.Drawing.FontStyle = i.Font.Style
                    Dim iFontSize As Single = i.Font.Size
                    iFontSize *= CropFactor
                    ' Example at 120 DPI: size 9 becomes 7.2, then 6.9 after subtracting 0.3 and
                    ' rounding to one decimal; at 96 DPI, 9 still drops to 8.7.
                    iFontSize = CSng(Math.Round(iFontSize - 0.3, 1))
                    ' Matches only the exact ComboBox type name, not subclasses; 6.9 becomes 8.97
                    ' and rounds to 9.
                    If i.GetType.ToString = "System.Windows.Forms.ComboBox" Then
                        iFontSize = CSng(Math.Round(iFontSize * 1.3, 1))
                    End If
                    Dim iFontFamily As String = i.Font.FontFamily.Name
                    ' Only the size changes; family, style, unit, charset and vertical flag are
                    ' copied from the old font.
                    Dim iNewFont As Font = New Font(iFontFamily, iFontSize, iStyle, iUnit, GdiCharSet, GdiVerticalFont)
                    ' A child that inherits its font from an already scaled container keeps it.
                    If Not (ParentScaled AndAlso i.Parent IsNot Nothing AndAlso i.Font Is i.Parent.Font) Then
                        i.Font = iNewFont
                        i.Refresh()
                    End If
                    If i.Controls.Count > 0 Then
                        ' The saved value is restored after the call, so later siblings at this
                        ' level see the flag as it was before.
                        Dim WasScaled As Boolean = ParentScaled
                        ParentScaled = True
                        ResizeFonts(i.Controls, FormText)
                        ParentScaled = WasScaled
                    End If
                Catch ex As Exception
                    ' Catching per control lets the loop go on with the remaining controls.
                    WriteError("Sub ResizeFonts-1, Form.Text = " & FormText, ex)
                End Try
            Next
        Catch ex As Exception
            WriteError("Sub ResizeFonts-2, Form.Text = " & FormText, ex)
        End Try
    End Sub
End Class
