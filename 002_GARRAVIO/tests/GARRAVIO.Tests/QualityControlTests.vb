' The quality-control window (System > IQK) with the tests and control standards of the shipped
' method file (ini\methodenfile.xml).
<Collection("Programm")>
Public Class QualityControlTests

    ''' <summary>
    ''' The test list is filled from the method file, and choosing a test and its control standard
    ''' shows the standard's range.
    ''' </summary>
    <Fact>
    Public Sub QualityControlListsTheTestsOfTheMethodFile()
        Dim f As frmUVIS = Main()
        Auf(Sub() f.mnIQK.PerformClick())
        Dim q As frmIQK = Auf(Function() Application.OpenForms.OfType(Of frmIQK).First)
        Try
            Assert.Equal({"0121 Ammonium mg/l NH4-N 14 mm", "101 Nitrate mg/l NO3 10 mm"}, Auf(Function() q.lstTest2.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray))
            Auf(Sub() q.lstTest2.SelectedIndex = 0)
            Auf(Sub() q.lstStandard2.SelectedIndex = 0)
            Assert.Equal({"Ammonium", "mg/l NH4-N", "1.3", "1.7"}, Auf(Function() {q.lbltxtMethode.Text, q.lbltxtEinheit.Text, q.lbltxtBereichVon.Text, q.lbltxtBereichBis.Text}))
        Finally
            Auf(Sub() q.Close())
        End Try
    End Sub

    ''' <summary>The plant / company field holds the company name entered at the first start.</summary>
    <Fact>
    Public Sub QualityControlShowsTheCompanyName()
        Dim f As frmUVIS = Main()
        Auf(Sub() f.mnIQK.PerformClick())
        Dim q As frmIQK = Auf(Function() Application.OpenForms.OfType(Of frmIQK).First)
        Try
            Assert.Equal(f._MN_User.Company_Name, Auf(Function() q.txtAnlage.Text))
            Auf(Sub()
                    q.lstTest2.SelectedIndex = 0
                    q.lstStandard2.SelectedIndex = 0
                End Sub)
            Assert.Equal(f._MN_User.Company_Name, Auf(Function() q.txtAnlage.Text))
        Finally
            Auf(Sub() q.Close())
        End Try
    End Sub

End Class
