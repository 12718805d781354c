''' <summary>
''' Turns raw readings from the parent's _Com1.GetStrey into an integer NTU value. GetAirValue and
''' GetZeroValue each take one reading into Leerwert and NullWert and ignore later calls, so the
''' zero reading should be taken before Get_NTU is read. Every Get_NTU read takes a new reading as
''' Messwert and picks GetNTU_1 or GetNTU_2. GetNTU_1 is a fixed quadratic scaled by NullWert, and
''' GetNTU_2 interpolates between StreyCal points through CalcLin when the device reports
''' HatStreulichtKalibrierung. Errors go to the parent's WriteErrorM and give 0, or -99 from
''' CalcLin.
''' </summary>
Class clsTruebung
	Implements IDisposable
#Region "Private Declarations"
	Private disposed As Boolean = False

  Private MyParent As frmUVIS = Nothing
  Private CI As System.Globalization.CultureInfo = _
          System.Globalization.CultureInfo.InvariantCulture

  ''' <summary>
  ''' 560 is both the starting value and the fallback GetAirValue stores for an empty, "true" or
  ''' non-positive reply.
  ''' </summary>
  Private Leerwert As Integer = 560
  Private NullWert As Integer = 0
  Private Messwert As Integer = 0

  Private dblNTU As Double = 0

  Private NTU As Integer = 0

  ''' <summary>
  ''' Once set, these flags make GetAirValue and GetZeroValue do nothing; they are reset only when
  ''' the read throws, so a failed read is retried on the next call.
  ''' </summary>
  Private LeerwertIsmeasured As Boolean = False
  Private NullIsMeasured As Boolean = False
  Private SF() As Integer
#End Region
#Region "Properties"
  Friend ReadOnly Property Get_Null_Value() As Integer
    Get
      Return NullWert
    End Get
  End Property
  Friend ReadOnly Property Get_Blank_Value() As Integer
    Get
      Return Leerwert
    End Get
  End Property
  ''' <summary>
  ''' Reading this property has side effects: each access pulls a fresh reading from _Com1 and
  ''' overwrites Messwert and NTU.
  ''' </summary>
  Friend ReadOnly Property Get_NTU() As Integer
    Get
      'Wenn Turb_19 dann eine Andere
      'Berechnung!
      If MyParent._Geraet.HatStreulichtKalibrierung Then
        Return GetNTU_2() '20061128_1150
      Else
        Return GetNTU_1()
      End If
    End Get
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
          Try
            SF = Nothing
            SF = Nothing
          Catch ex As Exception

          End Try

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
      Dim tstr As String = "Class clsTruebung, " & Caller & ChrW(13) & ChrW(10) & _
                           e.ToString

      MyParent.WriteErrorM(tstr, e)
    Catch ex As Exception

    End Try
  End Sub
#End Region

	Friend Sub New()
		MyBase.New()
		Me.disposed = False
	End Sub
	Friend Property SetMyParent() As frmUVIS
		Get
			Return MyParent
		End Get
    Set(ByVal value As frmUVIS)
      MyParent = value
    End Set
  End Property

  Friend Sub GetAirValue()
    Dim tstr As String = String.Empty

    Try
      If Me.LeerwertIsmeasured = False Then
        tstr = MyParent._Com1.GetStrey.Trim '20060907

        If tstr.Length < 1 Then
          Leerwert = 560
        ElseIf LCase(tstr.Trim) = "true" Then ' 20070731
          Leerwert = 560
        Else
          ' Val parses the leading number and gives 0 for text that does not start with one, which
          ' then falls into the 560 branch.
          Dim t_val As Integer = CInt(Val(tstr))

          If t_val > 0 Then
            Leerwert = t_val
          Else
            Leerwert = 560
          End If
        End If

        Me.LeerwertIsmeasured = True
      End If

    Catch ex As Exception
      WriteError("Sub GetAirValue, Leerwert = " & tstr, ex)
      Me.LeerwertIsmeasured = False
    End Try
  End Sub

  Friend Sub GetZeroValue()
    Try
      If Me.NullIsMeasured = False Then
        ' There is no fallback here: an unparsable reply stores 0, and GetNTU_1 later divides by
        ' this value.
        NullWert = CInt(Val(MyParent._Com1.GetStrey.Trim)) '20060907

        Me.NullIsMeasured = True
      End If

    Catch ex As Exception
      WriteError("Sub GetZeroValue, NullWert = " & NullWert.ToString(CI), ex)
      Me.NullIsMeasured = False
    End Try
  End Sub
  Private Function GetNTU_1() As Integer
    Try
      Messwert = CInt(Val(MyParent._Com1.GetStrey.Trim)) '20060907
      ' Worked example: NullWert 1189 gives tmpSF ≈ 0.9998, and Messwert 2000 then gives mTurb ≈
      ' 2000.4 and dblNTU ≈ 0.12 + 23.437 − 13.897 ≈ 9.66, rounded to 10. A NullWert of 0 makes
      ' mTurb infinite or NaN, CInt then throws and the catch returns 0.
      Dim tmpSF As Double = (NullWert / 1189.24)
      Dim mTurb As Double = Messwert / tmpSF

      dblNTU = (3 * 0.00000001 * mTurb ^ 2) + _
               (0.01171617 * mTurb) + _
               (-13.8971712)

      ' Math.Round with 0 digits rounds halves to the even integer.
      NTU = CInt(Math.Round(dblNTU, 0))

    Catch ex As Exception
      WriteError("Function GetNTU_1, Messwert = " & Messwert.ToString(CI), ex)
      NTU = 0
    End Try
    Return NTU
  End Function
  ''' <summary>
  ''' NTU anhand kalibrierter StreuFaktoren ermitteln
  ''' </summary>
  Private Function GetNTU_2() As Integer
    Try
      ' SF is read as pairs SF(2)/SF(3), SF(4)/SF(5), SF(6)/SF(7) and SF(8)/SF(9), each a raw
      ' reading and the NTU it maps to; a non-positive SF(6) or SF(8) marks that point as unused.
      ' An array too short for an index that gets touched throws, and the catch yields 0.
      SF = MyParent._Geraet.StreyCal
      Messwert = CInt(Val(MyParent._Com1.GetStrey.Trim))


      If Messwert < SF(2) Then
        Return 0

      Else 'Messwert >= SF(2)
        ' Every path below returns. Readings up to SF(4) use the first segment, which is also
        ' extrapolated upward when SF(6) is unused. Readings between SF(4) and SF(6) use the
        ' second segment. Above SF(6), the third segment is used if SF(8) is set; otherwise the
        ' second segment is extrapolated.
        NTU = 0

        If Messwert >= SF(2) And Messwert <= SF(4) Then
          NTU = CalcLin(SF(4), SF(2), SF(5), SF(3), Messwert)
          Return NTU
        ElseIf SF(6) > 0 Then
          If Messwert >= SF(4) And Messwert <= SF(6) Then
            NTU = CalcLin(SF(6), SF(4), SF(7), SF(5), Messwert)
            Return NTU
          End If
        ElseIf Messwert > SF(4) Then
          NTU = CalcLin(SF(4), SF(2), SF(5), SF(3), Messwert)
          Return NTU
        End If

        If SF(8) > 0 Then
          If Messwert >= SF(6) Then
            NTU = CalcLin(SF(8), SF(6), SF(9), SF(7), Messwert)
            Return NTU
          End If
        ElseIf Messwert > SF(6) Then
          NTU = CalcLin(SF(6), SF(4), SF(7), SF(5), Messwert)
          Return NTU
        End If
      End If

    Catch ex As Exception
      WriteError("Function GetNTU_2, Messwert = " & Messwert.ToString(CI), ex)
      NTU = 0
    End Try
    Return NTU
  End Function
  Private Function CalcLin(ByVal X2 As Integer, ByVal X1 As Integer, _
                           ByVal Y2 As Integer, ByVal Y1 As Integer, _
                           ByVal Wert As Integer) As Integer
    Try
      Dim m, b, y As Double
      ' The / operator divides as Double. Example: X1 100, Y1 0, X2 1100, Y2 10 and Wert 600 give
      ' m 0.01, b −1 and y 5. Equal X1 and X2 make m infinite or NaN, so CInt throws and -99 is
      ' returned.
      m = (Y2 - Y1) / (X2 - X1)
      b = Y1 - (m * X1)
      y = (m * Wert) + b
      Return CInt(y)
    Catch ex As Exception
      WriteError("Function CalcLin, X2 = " & X2.ToString(CI) & _
                 ", X1 = " & X1.ToString(CI) & _
                 ", Y2 = " & Y2.ToString(CI) & _
                 ", Y1 = " & Y1.ToString(CI) & _
                 ", Wert = " & Wert.ToString(CI), ex)
    End Try
    Return -99
  End Function
End Class
