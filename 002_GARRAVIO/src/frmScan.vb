Imports System.io
Imports Microsoft.Office.Interop
Imports System.Globalization ' Damit Mit passendem Punkt und Komma gearbeitet werden kann.

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmScan
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private MyParent As frmUVIS

    Private grO As Graphics ' Zum Speichern von Ausschnitten
    Private klfont As Font ' Aktive Schriftart mit aktiver Größe -> um Zeichenzeit zu verkürzen!

    Private Kinetikfenster As frmKinetik
    Private Methodenfenster As frmMethodCenter

    Private ptsStart As Point

    Private AutoX As Boolean
    Private AutoY As Boolean
    Private IsNullLinie As Boolean
    Private IsInLabelMode As Boolean
    Private LabelIsHit As Boolean
    Private IsSinglePeak As Boolean
    Private Beendet As Boolean
    Private IsScroll As Boolean

    Private IsActivated As Boolean

    Private Zeitpunkt As Integer
    Private AnzeigeZeit As Integer

    Private MousePoint As Point
    Private P1, P2 As Point
    Private MouseA1, MouseA2 As Double
    Private MouseClickY, MouseDifX, MouseDify As Integer
    Private IntervalX As Double
    Private IntervalY As Double
    ''' <summary>
    ''' In VB.NET every name in one As list shares that type, so all seven fields here are Double.
    ''' The same holds for the Integer and Point lists above.
    ''' </summary>
    Private xs, ys, xe, ye, W, MouseB, MouseF As Double
    Private EnhancedPosition As Integer

    Private pred As Predicate(Of frmUVIS.ScanLabel)
    ' Eigenschaften für Label:
    Private f1, f2 As Point
    Private ScanLabelColor As Color
    Private ScanLabelSize As Single
    Private ScanLabelStyle As FontStyle
    Private ScanLabelIsVertical As Boolean

    Private ScanLabelDeleted As Boolean

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' CleanUp and components.Dispose run only on an explicit Dispose, and only when the
        ' designer created a components container. A call from the finalizer (disposing = False)
        ' or a form without components skips both.
        If disposing AndAlso Not (components Is Nothing) Then
            ' components has not yet been disposed when CleanUp runs. Moving this call below
            ' components.Dispose would reverse that order.
            CleanUp()   'Zykl. Dispose vermeiden
            components.Dispose()
        End If
        ' The base call sits outside the If, so Form releases its own handle and controls on every
        ' path, including disposing = False.
        MyBase.Dispose(disposing)
    End Sub
End Class
