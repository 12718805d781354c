Imports System.IO

Friend Class clsUnits
  Implements IDisposable
#Region "Private Declarations"
  Private disposed As Boolean = False

  Private MyParent  As frmUVIS = Nothing

  Private Liste As ComboBox = Nothing
#End Region
#Region "Properties"
  Friend WriteOnly Property Get_List() As ComboBox
    Set(ByVal value As ComboBox)
      Liste = value
      FillList()
    End Set
  End Property
  Friend ReadOnly Property IsDisposed() As Boolean
    Get
      Return disposed
    End Get
  End Property
#End Region
#Region "Public Methods"
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    Try
      If Not Me.disposed Then
        If disposing Then
          Me.Liste = Nothing
          Me.disposed = True
        End If
      End If

      Me.disposed = True

    Catch ex As Exception
      WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
    End Try
  End Sub
  Friend Overloads Sub Dispose() Implements IDisposable.Dispose
    Try
      Dispose(True)
      GC.SuppressFinalize( Me )

    Catch ex As Exception
      WriteError("Overloads Sub Dispose", ex)
    End Try
  End Sub
#End Region
#Region "Private Methods"
  Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
    Try
      Dim tstr As String = "Class clsUnits, " & Caller & ChrW(13) & ChrW(10) & _
                           e.ToString

      MyParent.WriteErrorM(tstr, e)
    Catch ex As Exception

    End Try
  End Sub
#End Region

  Friend Sub New()
		MyBase.New()
    Me.disposed = False
    MyParent = Nothing
    Liste = Nothing
  End Sub
	Friend Property SetMyParent() As frmUVIS
		Get
			Return MyParent
		End Get
    Set(ByVal value As frmUVIS)
      MyParent = value
    End Set
  End Property
  
  Private Sub FillList()
    Dim IniPfad As String = frmUVIS.Data_Path & "\ini\units.ini"
    Dim ts() As String = Nothing
    Try
      Liste.Items.Clear()

      If File.Exists(IniPfad) Then
        ' The file is decoded as Windows-1252, one byte per character, which covers the µ and °
        ' used in unit names.
        Dim Inhalt As String = MyParent._Writer.ReadText(IniPfad, FileMode.Open, System.Text.Encoding.GetEncoding("windows-1252"))

        If Inhalt <> String.Empty Then
          ' Splitting on CR leaves each later line with a leading LF, which the loop below removes
          ' from index 1 on. For example, "mg/l" CR LF "ppm" CR LF becomes "mg/l", "ppm" and a
          ' trailing "", and all three are added.
          ts = Inhalt.Split(CChar(ChrW(13)))

          For a As Integer = 1 To ts.GetUpperBound(0)
            ts(a) = ts(a).Replace(ChrW(10), String.Empty)
          Next

          ' File entries are not checked against each other or against the fixed list, so
          ' duplicates and empty entries are added as they are.
          For a As Integer = 0 To ts.GetUpperBound(0)
            Liste.Items.Add(ts(a).Trim)
          Next a
        End If
      End If

      Liste.Items.Add("g/l")
      Liste.Items.Add("mg/l")
      Liste.Items.Add("mg/dl")
      Liste.Items.Add("mg/ml")
      Liste.Items.Add("1/m")
      Liste.Items.Add("mol/l")
      Liste.Items.Add("mmol/l")
      Liste.Items.Add("µmol/ml")
      Liste.Items.Add("mmol/ml")
      Liste.Items.Add("µg/l")
      Liste.Items.Add("ng/l")
      Liste.Items.Add("µg/ml")
      Liste.Items.Add("ng/ml")
      Liste.Items.Add("µg/µl")
      Liste.Items.Add("ng/µl")
      Liste.Items.Add("Kg/ha")
      Liste.Items.Add("mg/100g")
      Liste.Items.Add("mg/kg")
      Liste.Items.Add("%")
      Liste.Items.Add("E")
      Liste.Items.Add("FAU")
      Liste.Items.Add("pH")
      Liste.Items.Add("ppm")
      Liste.Items.Add("ppb")

      Liste.Items.Add("°d")
      Liste.Items.Add("°e")
      Liste.Items.Add("°f")
      Liste.Items.Add(" ")
      ' Index 0 is the first file entry when the file had text, otherwise "g/l".
      Liste.SelectedIndex = 0
    Catch ex As Exception
      WriteError("Sub FillList", ex)
    Finally
      ts = Nothing
      ts = Nothing
    End Try
  End Sub
End Class
