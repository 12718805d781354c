Partial Class frmIQK
    Inherits System.Windows.Forms.Form

#Region " Windows Form-Designer generierter Code "

    Private Structure QuariRiaTest
        Dim INDEX As Integer
        Dim REF As String
        Dim Name_DE As String
        Dim Name_EN As String
        Dim Name_FR As String
        Dim Name_PL As String
        Dim Name_ES As String
        Dim Zusatz As String
        Dim Von As Single
        Dim Bis As Single
        Dim Unit As String
        Dim Formula As String
        Dim Küvette As Integer
        Dim WL As Integer
        Dim Offset As Double
        ' --- Kalibrierfunktion: y = F4 * x^4 + F3 * x^3 + F2 * x^2 + F1 * x + F0 ---
        Dim F4 As Single
        Dim F3 As Single
        Dim F2 As Single
        Dim F1 As Single
        Dim F0 As Single
        '------------------------------------------------------------------------------
        Dim Dezimalen As Integer
        Dim Photometer As Integer
        Dim LAST_CHANGED As String
        Dim CHANGED_BY As String
        Dim strST_Index As String
        Dim ST_Index() As Integer
        Dim Standards() As ControlStandard
    End Structure

    Private Structure Sollwert1
        Dim von As Single
        Dim bis As Single
        Dim Einheit As String
        Dim Stellen As Integer
    End Structure
#End Region
End Class
