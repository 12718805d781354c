' Builds the localized text block that heads a measurement report: date, time, cuvette size,
' measurement number and sample name, plus optional cell material, turbidity and dilution lines.
' Labels are looked up while the protocol language is active, and the form language is switched
' back afterward.
Imports System.Windows.Forms.Form
Imports System.IO.Directory
Imports System.Math
Imports System.Text

Partial Friend Class frmFarbe
    Inherits System.Windows.Forms.Form

    Public WithEvents lstCellMaterial As System.Windows.Forms.ComboBox

    Private Function GetData_Report(ByVal Dif As Integer) As String

        Dim builder As New StringBuilder(5000)

        Try
            'Prüfsumme wird nicht gebildet.

            '############## Für Protokoll ################################################
            MyParent.SetProtocolLanguage()

            '2207
            builder.Append(vbCrLf)

            builder.Append(MyParent._lang.GetLangVal("General", "Datum") & " : " & MyParent.Get_Date_String & ",  ")
            builder.Append(MyParent._lang.GetLangVal("frmUVIS", "ToolTipLabel2") & " : " & TimeString & vbCrLf)
            builder.Append(MyParent._lang.GetLangVal("frmScandaten", "Label2") & " : " & FirstCuvette & " mm" & ",  ")
            ' Shows one less than TestZaehler, so a counter of 5 prints 4.
            builder.Append(MyParent._lang.GetLangVal("frmMultiWL", "Messung") & " : " & (TestZaehler - 1).ToString(CI) & vbCrLf)

            ' Dif = 1 lists AlterName as sample 0 and the current name as sample 1; any other
            ' value prints only the current name.
            If Dif = 1 Then '06-05-2008
                builder.Append(Me.lblProbe.Text & " 0: " & AlterName & vbCrLf)
                builder.Append(Me.lblProbe.Text & " 1: " & Me.txtProbe.Text)
            Else
                builder.Append(Me.lblProbe.Text & " : " & Me.txtProbe.Text)
            End If

            ' Both index 0 and no selection (-1) leave the material out.
            If lstCellMaterial.SelectedIndex > 0 Then
                builder.Append("     " & MyParent._lang.GetLangVal("frmFarbe", "CellMaterial") & " " & Me.lstCellMaterial.Text & vbCrLf)
            End If

            builder.Append(vbCrLf)

            '11-04-2012
            If Truebung > Trubgrenze Then
                '07-05-2014
                If Truebung > 2000 Then
                    ' Above 2000 the NTU value is left out; a reading of 150 would print as "(150
                    ' NTU)".
                    builder.Append(MyParent._lang.GetLangVal("General", "IsTurbid"))
                Else
                    builder.Append(MyParent._lang.GetLangVal("General", "IsTurbid") & " (" & Truebung.ToString(CI) & " NTU)")
                End If

                builder.Append(vbCrLf)
            End If

            If Verduennungsfaktor > 0 Then

                builder.Append(MyParent._lang.GetLangVal("XML_Photometer", "Verdünnung") & " [1 + x] : " & Verduennungsfaktor.ToString(CI) & vbCrLf)
                builder.Append(vbCrLf)
            End If

        Catch ex As Exception
            ' The error is logged, and the text built so far is still returned.
            WriteError("clsFarbe_Tools, Function GetData_Report, Dif = " & Dif.ToString(CI), ex)
        End Try

        ' This sits outside the Try block, so the form language is restored even after an error.
        MyParent.SetFormLanguage()

        Return builder.ToString
    End Function
End Class
