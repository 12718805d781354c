''' <summary>
''' Imports a binary scan file into the parent form frmUVIS. Assigning SetMyPath checks that the
''' file exists and then runs OpenFile. OpenFile reads the bytes through the parent's writer and
''' checks a short header. It then collects 16-byte X/Y double records, resamples them onto a 0.1
''' grid through clsScanNormalizer, and passes the result to the form's CreateScan,
''' CalculateZeroValues and DrawScan in that order. SetMyParent must be assigned first, because
''' import, messages and error logging all go through the form. Busy, Status and Error_Text report
''' the last import, and the object disposes itself when the file is missing or the import fails.
''' </summary>
Friend Class clsSECOMAM
    Implements IDisposable

    'local class variables
    Private disposed As Boolean = False
    ''' <summary>
    ''' Assign this through SetMyParent before SetMyPath; OpenFile and WriteError dereference it
    ''' without a check.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing

    'local properties
    Private IsBusy As Boolean = False
    Friend ReadOnly Property Busy() As Boolean
        Get
            Return IsBusy
        End Get
    End Property

    Private IsOK As Boolean = True
    Friend ReadOnly Property Status() As Boolean
        Get
            Return IsOK
        End Get
    End Property

    Private ErrorMessage As String = String.Empty
    Friend ReadOnly Property Error_Text() As String
        Get
            Return ErrorMessage
        End Get
    End Property

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    'dispose
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Only resets the status fields; disposed ends up True even when disposing is False, so a
        ' second call changes nothing.
        Try
            If Not Me.disposed Then
                If disposing Then
                    'dispose managed resources
                    'clean string properties
                    ErrorMessage = String.Empty
                    'reset object properties
                    IsBusy = False
                    IsOK = True
                    'end dispose managed resources
                    disposed = True
                End If
            End If
            disposed = True
        Catch ex As System.Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
        End Try
    End Sub

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            'Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As System.Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    'class methods
    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        Dim message As String
        ' Every exception is swallowed, including the one raised when MyParent is still Nothing,
        ' so logging never throws back into the calling Catch block.
        Try
            message = "Class clsSECOMAM, " & Caller
            If e Is Nothing Then
                message &= vbNewLine
                MyParent.WriteErrorM(message, Nothing)
            Else
                message &= vbNewLine & e.ToString
                MyParent.WriteErrorM(message, e)
            End If
        Catch ex As System.Exception
            'do nothing
        End Try
    End Sub

    Friend Sub New()
        Try
            disposed = False
        Catch ex As System.Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    'properties
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

    Private LoadPath As String = String.Empty
    Friend Property SetMyPath() As String
        Get
            Return LoadPath
        End Get
        Set(ByVal value As String)
            LoadPath = value
            ' A missing file or a failed import ends in Dispose, which resets Status to True and
            ' Error_Text to empty, so IsDisposed is what still shows the failure afterwards.
            If Not System.IO.File.Exists(LoadPath) Then
                Dispose()
                Exit Property
            End If
            If Not OpenFile(LoadPath) Then Dispose()
        End Set
    End Property


    Private Function OpenFile(ByVal Pfad As String) As Boolean
        Dim Daten() As Byte = Nothing
        Dim Temp() As Byte = Nothing
        Dim X() As Double = Nothing
        Dim Y() As Double = Nothing
        Try
            ErrorMessage = String.Empty
            IsOK = True
            IsBusy = True
            Daten = MyParent._Writer.ReadBinary(Pfad)
            Temp = CopyArray(Daten, 0, 7)
            Dim A, B, AB As Integer
            Dim Wert As Double
            ' Header rule: bytes 0 and 1 must not sum to zero, and bytes 2 to 6 must all be zero;
            ' anything else is rejected with a warning box and a Save_Message.
            A = CInt(Temp(0)) + CInt(Temp(1))
            B = 0
            For i As Integer = 2 To 6
                B = B + Temp(i)
            Next
            If B <> 0 Or A = 0 Then
                IsOK = False
                ErrorMessage = "Not a SECOMAM scan file!"
                MessageBox.Show _
                (ErrorMessage, MyParent._lang.GetLangVal("General", "MessageBox Fehler"), _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                MyParent._Writer.Save_Message = ErrorMessage
                IsBusy = False
                Return False
            End If

            'anzahl der messwerte bestimmen
            AB = 0
            ' Records start at offset 2 and are 16 bytes each, an X double followed by a Y double.
            ' Counting stops at the first X equal to zero. Example: three nonzero X values
            ' followed by a zero give AB = 3, reduced to 2, so X and Y each get three elements; if
            ' the first X is zero, AB becomes -1 and the arrays are empty.
            For i As Integer = 2 To Daten.Length - 16 Step 16
                Temp = CopyArray(Daten, i, 8)
                Wert = BitConverter.ToDouble(Temp, 0)
                If Wert = 0 Then Exit For
                AB += 1
            Next
            AB = AB - 1

            'arrays dimensionieren
            ReDim X(AB)
            X.Initialize()
            ReDim Y(AB)
            Y.Initialize()
            Dim Count As Integer = 0
            For i As Integer = 2 To Daten.Length - 18 Step 16
                ' Stops after AB + 1 records, so only the records counted above are copied, even
                ' if more data follows.
                If Count = AB + 1 Then Exit For
                Temp = CopyArray(Daten, i, 16)
                X(Count) = BitConverter.ToDouble(Temp, 0)
                Y(Count) = BitConverter.ToDouble(Temp, 8)
                Count += 1
            Next
            Dim Titel As New System.Text.StringBuilder(20)
            ' The title is 20 bytes read from a fixed offset, one character per byte; a shorter
            ' file throws here and is handled in the Catch block.
            For i As Integer = 13603 To 13622
                Titel.Append(Chr(CInt(Daten(i))))
            Next

            Dim Farbe As Color = Color.Black
            Dim tmp As frmUVIS.NewScanValues = Nothing

            ' Resolution 10 selects the 0.1 grid resampling; both optional normalizer steps are
            ' off, so only resampling and gap filling run.
            Using Normalisierung As New clsScanNormalizer(False, False)
                With Normalisierung
                    .SetMyParent = MyParent
                    tmp = .Normalize(X, Y, 10)
                End With
            End Using

            MyParent.CreateScan _
            (tmp.X, tmp.Y, "SECOMAM Import File", _
            Titel.ToString, String.Empty, -99, "---", False, Farbe)

            ' Zero values are computed on the newly created scan before it is drawn.
            MyParent.CalculateZeroValues()
            MyParent.DrawScan(1, -99)

            MyParent._Scan_Fenster.Text = _
             MyParent._lang.GetLangVal("frmScan", "Me.Text") & " - " & Pfad

        Catch ex As System.Exception
            WriteError("Sub OpenFile, Pfad = " & Pfad, ex)
            ErrorMessage = ex.ToString
            IsOK = False
            IsBusy = False
            Return False
        Finally
            ' Also runs on the Return False in the Catch block; it only drops the local array
            ' references.
            Daten = Nothing
            Temp = Nothing
            X = Nothing
            Y = Nothing
        End Try
        ' Reached only when no exception occurred, so the status reset here marks a completed
        ' import.
        ErrorMessage = String.Empty
        IsOK = True
        IsBusy = False
        Return True
    End Function

    Private Function CopyArray(ByRef T() As Byte, ByVal StartIndex As Integer, ByVal Length As Integer) As Byte()
        ' If the copy fails, for example because it would read past the end of the data, the error
        ' is logged and a zero-filled array of the requested length is still returned.
        Dim tmp(Length - 1) As Byte
        Try
            Array.Copy(T, StartIndex, tmp, 0, Length)
        Catch ex As System.Exception
            WriteError("Function CopyArray", ex)
        End Try
        Return tmp
    End Function

End Class
