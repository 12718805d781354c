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

    ''' <summary>
    ''' Without the IQK applications the window evaluates the standard measurements: an operator
    ''' chosen in the list shows his measurements without a test LOT, not his IQK records.
    ''' </summary>
    <Fact>
    Public Sub StandardEvaluationListsAnOperatorsMeasurementsWithoutIqkRecords()
        Dim f As frmUVIS = Main()
        Dim Anwender As String = "A" & DateTime.Now.Ticks.ToString(Globalization.CultureInfo.InvariantCulture)
        Dim Vorher As Boolean = f._Software.ShowIQKAnwendungen
        Auf(Sub()
                Dim t As DataTable = f._Quariria_DB_Manager.Get_Data_Table
                For Each Lot As String In {"", "T1"}
                    Dim r As DataRow = t.NewRow
                    r(0) = "201" : r(1) = "Test" : r(2) = "Ort" : r(3) = f.Get_Date_String : r(4) = f.Get_Time_String : r(5) = 0 : r(6) = 4.8
                    r(7) = "mg/l" : r(8) = "" : r(9) = "0" : r(10) = Anwender : r(11) = "NUV0400" : r(12) = 2 : r(13) = True : r(14) = 5.0
                    r(15) = 0.5 : r(16) = Lot : r(17) = Lot : r(20) = 0.48 : r(21) = False
                    t.Rows.Add(r)
                Next
                f._Quariria_DB_Manager.Add_To_Quariria_Database(t)
                f._Software.ShowIQKAnwendungen = False
                f.mnIQK.PerformClick()
            End Sub)
        Dim q As frmIQK = Auf(Function() Application.OpenForms.OfType(Of frmIQK).First)
        Dim Timer As System.Windows.Forms.Timer = Auf(Function() Meldungen(New List(Of String)))
        Try
            Auf(Sub() q.lstAuswahl.SelectedItem = Anwender)
            Assert.Equal({""}, Auf(Function() q.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(x) x.Cells(9).Value.ToString).ToArray))
        Finally
            Auf(Sub()
                    Timer.Stop()
                    q.Close()
                    f._Software.ShowIQKAnwendungen = Vorher
                End Sub)
        End Try
    End Sub

End Class
