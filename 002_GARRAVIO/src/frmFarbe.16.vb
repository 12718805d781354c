' Releases everything the colour form holds when it is torn down, and saves what must survive
' first. Cleanup starts by calling SaveCieLabRefs and SaveFavorites while their tables still
' exist. It then may pass the current report text to MyParent.SaveOriginal, and disposes the child
' windows, fonts, DataTables, DataSets and DataViews. Next it resets the measurement, colour-space
' and reference fields and clears the string settings. It clears the MyParent link last because
' earlier steps still call the parent. SaveFavorites writes the favourites table to FavoritePath
' as XML with an embedded schema, but only when the table has rows.
#Region " Imports "

Imports CS = System.Globalization.CultureInfo
Imports System.Text
Imports System.Windows.Forms
Imports System.Math
Imports System.Convert
Imports System.IO.Path
Imports System.Drawing.Printing
Imports System.Globalization.CultureInfo
Imports System.Resources
Imports System.Data

#End Region

Partial Class frmFarbe
    Inherits System.Windows.Forms.Form

#Region " Privates "
#End Region

#Region " Publics "

#Region " Labs "

    '

    '
    '

#End Region

#Region " Datasets "

    '
    '
    '
    '
    '
    '
    '
    '
    '
    '

#End Region

#Region " Extinktion X "

#Region " EBC "
#End Region

#Region " ASBC "
#End Region

#Region " IOD "
#End Region

#Region " PtCo "
#End Region

#Region " ADMI "
#End Region

#Region " strFarbzahlen "
#End Region

#Region " Gardner "
#End Region

#End Region

#Region " Printing "

#End Region

    '
    '
    '
    '
    '
    '
    '
    '
    '
    '
    '                                       'zweiter Index Farbnummer (Farbzahlen) bzw. Seite (Fotometrie)

#Region " Export "

#End Region

#Region " Fonts "

    'General Purpose Font Collection

#End Region

#Region " Clear Sub "

    Private Sub Cleanup()
        Try
            ' Both saves must run before the tables are disposed further down. SaveFavorites reads
            ' dtFavoriten, which is disposed and set to Nothing later in this method. If these
            ' calls moved below that point, dtFavoriten would be Nothing, the guard in
            ' SaveFavorites would fail and nothing would be written.
            SaveCieLabRefs()
            SaveFavorites()

            ' Resets the parent window's status strip size display, since this form's data is
            ' about to be discarded.
            MyParent.ToolStripStatusLabel4.Text = "0 Byte"

            ' AndAlso short-circuits, so Reports(2) and Reports(1) are only indexed once the array
            ' itself is known to exist. Reports(0) is not needed for this step and is not checked
            ' here.
            If Not Reports Is Nothing AndAlso _
                Not Reports(2) Is Nothing AndAlso _
                Not Reports(1) Is Nothing Then

                Dim sb As StringBuilder
                ' Reports(2) takes priority whenever it holds any text, and Reports(1) is the
                ' fallback. Example: Reports(2).Length = 0 and Reports(1).Length = 120, so sb
                ' points at Reports(1). This is a reference to the same builder, not a copy.
                If Reports(2).Length > 0 Then
                    sb = Reports(2)
                Else
                    sb = Reports(1)
                End If

                Dim str As String = String.Empty
                ' When the chosen builder is empty, nothing is handed to the parent and str stays
                ' String.Empty.
                If sb.Length > 0 Then
                    str = sb.ToString
                    ' The ordinal check looks for the two-character vbNewLine sequence at the very
                    ' end and strips exactly those two characters. Only in that case is the text
                    ' then trimmed. Example: "A" & vbNewLine & "B" & vbNewLine becomes "A" &
                    ' vbNewLine & "B".
                    If str.EndsWith(vbNewLine, StringComparison.Ordinal) Then
                        str = str.Substring(0, str.Length - 2)
                        str = str.Trim
                    End If

                    ' The text goes to MyParent.SaveOriginal with the argument 5 only when
                    ' MyParent.CountBreak returns more than 2 for it. Otherwise the report is
                    ' discarded with the rest of the form state.
                    If MyParent.CountBreak(str) > 2 Then MyParent.SaveOriginal(str, 5)

                End If
                ' The local string is cleared right after use; it is not read again.
                str = String.Empty
                str = Nothing
            End If

            ' StandardFenster and SpielFenster are disposed without an IsDisposed check. Each is
            ' set to Nothing so that no later code in this class can reach a disposed form through
            ' it.
            If Not StandardFenster Is Nothing Then
                StandardFenster.Dispose()
                StandardFenster = Nothing
            End If
            If Not SpielFenster Is Nothing Then
                SpielFenster.Dispose()
                SpielFenster = Nothing
            End If

            ' Re-enables the parent's mnBier menu item.
            MyParent.mnBier.Enabled = True
            ' Farbrechner is set to Nothing whether or not it existed, so the assignment sits
            ' outside the If.
            If Not Farbrechner Is Nothing Then Farbrechner.Dispose()
            Farbrechner = Nothing
            ' Application.UseWaitCursor = False clears the wait cursor on every open form of the
            ' application, not only on this one.
            Application.UseWaitCursor = False
            Opener = Nothing
            ' SpektrumFenster and Farbtafel are checked with IsDisposed first, so Dispose is
            ' skipped if either window has already been disposed. The reference is still cleared
            ' in both cases.
            If Not SpektrumFenster Is Nothing Then
                If Not SpektrumFenster.IsDisposed Then
                    SpektrumFenster.Dispose()
                End If
                SpektrumFenster = Nothing
            End If
            If Not Farbtafel Is Nothing Then
                If Not Farbtafel.IsDisposed Then
                    Farbtafel.Dispose()
                End If
                Farbtafel = Nothing
            End If

            NullIsMeasured = Nothing
            OnlineFenster = Nothing
            ' Each report builder is emptied in place with Remove(0, Length) before the array is
            ' dropped. Any other reference to the same StringBuilder sees it empty as well. This
            ' must come after the save at 128; emptying first would leave SaveOriginal nothing to
            ' store.
            If Not Reports Is Nothing AndAlso Not Reports(0) Is Nothing Then
                If Reports(0).Length > 0 Then Reports(0).Remove(0, Reports(0).Length)
            End If
            If Not Reports Is Nothing AndAlso Not Reports(1) Is Nothing Then
                If Reports(1).Length > 0 Then Reports(1).Remove(0, Reports(1).Length)
            End If
            If Not Reports Is Nothing AndAlso Not Reports(2) Is Nothing Then
                If Reports(2).Length > 0 Then Reports(2).Remove(0, Reports(2).Length)
            End If


            ' After the three builders are emptied, the array itself is released.
            Reports = Nothing
            Reports = Nothing
            ExRow = Nothing
            '
            'The font resources we consumed should be disposed so that any operating system resources consumed by these fonts are freed.
            If Not Font16 Is Nothing Then Font16.Dispose()
            Font16 = Nothing
            If Not Font16IT Is Nothing Then Font16IT.Dispose()
            Font16IT = Nothing
            If Not Font12IT Is Nothing Then Font12IT.Dispose()
            Font12IT = Nothing
            If Not Font12Normal Is Nothing Then Font12Normal.Dispose()
            Font12Normal = Nothing
            If Not Font12Bold Is Nothing Then Font12Bold.Dispose()
            Font12Bold = Nothing
            If Not Font10Bold Is Nothing Then Font10Bold.Dispose()
            Font10Bold = Nothing
            If Not Font10 Is Nothing Then Font10.Dispose()
            Font10 = Nothing
            If Not Font9BoldItalic Is Nothing Then Font9BoldItalic.Dispose()
            Font9BoldItalic = Nothing
            If Not Font9Bold Is Nothing Then Font9Bold.Dispose()
            Font9Bold = Nothing
            If Not Font9Normal Is Nothing Then Font9Normal.Dispose()
            Font9Normal = Nothing
            If Not Font8 Is Nothing Then Font8.Dispose()
            Font8 = Nothing

            ' ExRow and ExportRow are only references to rows and are simply cleared. The tables
            ' they belong to are disposed below.
            ExRow = Nothing
            ExportRow = Nothing
            rowRef = Nothing
            row = Nothing
            StandardMeasurement = Nothing
            ' Each DataTable, DataSet and DataView is disposed and then set to Nothing. The null
            ' check in front of each Dispose keeps a missing object from throwing, which would
            ' jump to the Catch and skip every reset that follows.
            If Not ExTable Is Nothing Then
                ExTable.Dispose()
                ExTable = Nothing
            End If

            If Not dtSF Is Nothing Then
                dtSF.Dispose()
                dtSF = Nothing
            End If
            If Not dtGrad Is Nothing Then
                dtGrad.Dispose()
                dtGrad = Nothing
            End If
            If Not dtDevObs Is Nothing Then
                dtDevObs.Dispose()
                dtDevObs = Nothing
            End If
            If Not dtFL11 Is Nothing Then
                dtFL11.Dispose()
                dtFL11 = Nothing
            End If
            If Not dtRef Is Nothing Then
                dtRef.Dispose()
                dtRef = Nothing
            End If
            ' ListTable is only dereferenced here, not disposed. ListDS at 263 is handled the same
            ' way.
            ListTable = Nothing
            If Not ExportTable Is Nothing Then
                ExportTable.Dispose()
                ExportTable = Nothing
            End If
            ' dtFavoriten can be disposed at this point because SaveFavorites has already written
            ' it at 105.
            If Not dtFavoriten Is Nothing Then
                dtFavoriten.Dispose()
                dtFavoriten = Nothing
            End If

            If Not DETable Is Nothing Then
                DETable.Dispose()
                DETable = Nothing
            End If
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            If Not dsFL11 Is Nothing Then
                dsFL11.Dispose()
                dsFL11 = Nothing
            End If
            If Not dsDevObs Is Nothing Then
                dsDevObs.Dispose()
                dsDevObs = Nothing
            End If
            If Not dsRef Is Nothing Then
                dsRef.Dispose()
                dsRef = Nothing
            End If
            ListDS = Nothing
            If Not dvRef Is Nothing Then
                dvRef.Dispose()
                dvRef = Nothing
            End If
            If Not dvFavoriten Is Nothing Then
                dvFavoriten.Dispose()
                dvFavoriten = Nothing
            End If

            ' GetUpperBound(0) is -1 for an empty array. Either way Messung ends as Nothing when
            ' it was set.
            If Not Messung Is Nothing Then
                If Messung.GetUpperBound(0) > -1 Then Messung = Nothing
                Messung = Nothing
            End If

            ' Assigning Nothing resets each field to its type's default: zero or False for value
            ' types, and a null reference for arrays and objects.
            RGB = Nothing
            HSB = Nothing
            HSL = Nothing
            YUV = Nothing
            CMYK = Nothing
            DXYZ = Nothing
            dDXYZ = Nothing

            Plab = Nothing
            LStern = Nothing
            aStern = Nothing
            bStern = Nothing
            MetamerieIndexIlmFL = Nothing
            MetamerieIndexIlmA = Nothing
            MetamerieIndexObs = Nothing
            cStern = Nothing
            Hab = Nothing
            HI = Nothing
            YI = Nothing
            L99 = Nothing
            a99 = Nothing
            b99 = Nothing
            C99 = Nothing
            H99 = Nothing

            L99_FL11 = Nothing
            a99_FL11 = Nothing
            b99_FL11 = Nothing

            dL99 = Nothing
            da99 = Nothing
            db99 = Nothing
            dC99 = Nothing
            dH99 = Nothing

            fL = Nothing
            fa = Nothing
            fb = Nothing
            fc = Nothing
            fHab = Nothing
            fHI = Nothing
            fYI = Nothing
            kk = Nothing
            CIETint = Nothing
            CIEWhite = Nothing
            dCIETint = Nothing
            dCIEWhite = Nothing

            ' These fields are reset the same way as the Lab block above: plain values and their
            ' f-prefixed counterparts together.
            ustrich = Nothing
            vstrich = Nothing
            vstern = Nothing
            ustern = Nothing

            huv = Nothing
            cuv = Nothing
            Suv = Nothing
            ColorRefValues = Nothing
            fustrich = Nothing
            fvstrich = Nothing
            fvstern = Nothing
            fustern = Nothing
            fhuv = Nothing
            fcuv = Nothing
            fSuv = Nothing

            HunterL = Nothing
            Huntera = Nothing
            Hunterb = Nothing
            HunterC = Nothing
            HunterH = Nothing

            fHL = Nothing
            fHa = Nothing
            fHb = Nothing
            fHC = Nothing
            fHH = Nothing

            ' The colour-number results, their f- or d-prefixed companions and their text forms
            ' are reset together. A later measurement therefore cannot show a stale number next to
            ' a fresh string.
            ICUMSA = Nothing
            fICUMSA = Nothing
            KlettZahl1 = Nothing
            KlettZahl2 = Nothing
            GardnerFarbzahl = Nothing
            ASTMString = Nothing
            ASTMWert = Nothing
            USPString = Nothing
            USPAbstand = Nothing
            fUSPAbstand = Nothing

            PhEurString = Nothing
            PhEurAbstand = Nothing
            fPhEurAbstand = Nothing

            CustomS = Nothing

            Kor = Nothing
            Ext = Nothing
            FF = Nothing
            fFF = Nothing

            FFFL = Nothing
            fFFFL = Nothing

            FFDev = Nothing
            fFFDev = Nothing

            FFA = Nothing
            fFFA = Nothing

            Fn = Nothing
            fFn = Nothing

            Trans = Nothing
            Faerbung = Nothing
            fFaerbung = Nothing
            strFaerbung = Nothing
            wTemperatur = Nothing
            pHWert = Nothing
            dE = Nothing

            ' Scan, wavelength and spectral arrays are released here, together with the illuminant
            ' spectra Strahlung, StrahlungFL11 and StrahlungA.
            Scan = Nothing
            Wellenlaenge = Nothing

            MessWerte = Nothing
            Transmission = Nothing
            Transmission2 = Nothing
            Trans2 = Nothing
            fTrans2 = Nothing
            WaveL = Nothing

            Strahlung = Nothing
            Strahlung2 = Nothing
            StrahlungFL11 = Nothing
            StrahlungA = Nothing
            SpektralWerte = Nothing
            SpektraleWerte = Nothing
            DevObserver = Nothing
            EBC = Nothing
            dEBC = Nothing
            ASBC = Nothing
            dASBC = Nothing
            RefNames = Nothing

            IodFarbZahl = Nothing
            fIodFarbZahl = Nothing

            PtCoFarbZahl = Nothing
            dPtCoFarbZahl = Nothing

            ADMIZahl = Nothing
            fADMIZahl = Nothing

            strPtCoFarbZahl = Nothing
            SayboltString = Nothing
            ADMIString = Nothing

            Gardnerabweichung = Nothing
            ErlaubteAbweichung = Nothing
            GardnerFehler = Nothing
            GardnerRichtung = Nothing

            Z1 = Nothing
            Z2 = Nothing
            X1 = Nothing
            X2 = Nothing

            ' Integrale and the header and range flags are reset with the spectral data they
            ' belong to.
            Integrale = Nothing

            HeaderIsWritten = Nothing
            RefFieldNames = Nothing
            PhEurOutOfRange = Nothing
            GardnerTrans = Nothing

            RGB = Nothing
            HSB = Nothing
            HSL = Nothing
            YUV = Nothing
            CMYK = Nothing
            DXYZ = Nothing
            dDXYZ = Nothing
            Plab = Nothing
            LStern = Nothing
            aStern = Nothing
            bStern = Nothing
            MetamerieIndexIlmFL = Nothing
            MetamerieIndexIlmA = Nothing
            MetamerieIndexObs = Nothing
            cStern = Nothing
            Hab = Nothing
            HI = Nothing
            YI = Nothing
            L99 = Nothing
            a99 = Nothing
            b99 = Nothing
            C99 = Nothing
            H99 = Nothing

            L99_FL11 = Nothing
            a99_FL11 = Nothing
            b99_FL11 = Nothing

            dL99 = Nothing
            da99 = Nothing
            db99 = Nothing
            dC99 = Nothing
            dH99 = Nothing

            fL = Nothing
            fa = Nothing
            fb = Nothing
            fc = Nothing
            fHab = Nothing
            fHI = Nothing
            fYI = Nothing
            kk = Nothing
            CIETint = Nothing
            CIEWhite = Nothing
            dCIETint = Nothing
            dCIEWhite = Nothing

            ustrich = Nothing
            vstrich = Nothing
            vstern = Nothing
            ustern = Nothing

            huv = Nothing
            cuv = Nothing
            Suv = Nothing
            ColorRefValues = Nothing
            fustrich = Nothing
            fvstrich = Nothing
            fvstern = Nothing
            fustern = Nothing

            fhuv = Nothing
            fcuv = Nothing
            fSuv = Nothing

            HunterL = Nothing
            Huntera = Nothing
            Hunterb = Nothing
            HunterC = Nothing
            HunterH = Nothing

            fHL = Nothing
            fHa = Nothing
            fHb = Nothing
            fHC = Nothing
            fHH = Nothing

            ICUMSA = Nothing
            fICUMSA = Nothing
            KlettZahl1 = Nothing
            KlettZahl2 = Nothing
            GardnerFarbzahl = Nothing
            ASTMString = Nothing
            USPString = Nothing
            USPAbstand = Nothing
            fUSPAbstand = Nothing
            PhEurString = Nothing
            PhEurAbstand = Nothing
            fPhEurAbstand = Nothing

            CustomS = Nothing
            Kor = Nothing
            ASTMWert = Nothing
            Ext = Nothing
            FF = Nothing
            fFF = Nothing

            FFFL = Nothing
            fFFFL = Nothing

            FFDev = Nothing
            fFFDev = Nothing

            FFA = Nothing
            fFFA = Nothing

            Fn = Nothing
            fFn = Nothing

            Trans = Nothing
            Faerbung = Nothing
            fFaerbung = Nothing
            strFaerbung = Nothing
            wTemperatur = Nothing
            pHWert = Nothing
            dE = Nothing

            Scan = Nothing
            Wellenlaenge = Nothing

            MessWerte = Nothing
            Transmission = Nothing
            Transmission2 = Nothing
            Trans2 = Nothing
            fTrans2 = Nothing
            WaveL = Nothing

            Strahlung = Nothing
            Strahlung2 = Nothing
            StrahlungFL11 = Nothing
            StrahlungA = Nothing
            SpektralWerte = Nothing
            SpektraleWerte = Nothing
            DevObserver = Nothing
            EBC = Nothing
            dEBC = Nothing
            ASBC = Nothing
            dASBC = Nothing
            RefNames = Nothing

            IodFarbZahl = Nothing
            fIodFarbZahl = Nothing


            PtCoFarbZahl = Nothing
            dPtCoFarbZahl = Nothing

            ADMIZahl = Nothing
            fADMIZahl = Nothing

            strPtCoFarbZahl = Nothing
            SayboltString = Nothing
            ADMIString = Nothing

            Gardnerabweichung = Nothing
            ErlaubteAbweichung = Nothing
            GardnerFehler = Nothing
            GardnerRichtung = Nothing

            Z1 = Nothing
            Z2 = Nothing
            X1 = Nothing
            X2 = Nothing

            Integrale = Nothing

            HeaderIsWritten = Nothing
            RefFieldNames = Nothing
            PhEurOutOfRange = Nothing
            GardnerTrans = Nothing

            ' Each string is first set to String.Empty and then to Nothing. The second assignment
            ' decides the final state, so these fields end as Nothing.
            RefName = String.Empty
            Test_Version = String.Empty
            CustomName = String.Empty
            FavoritePath = String.Empty
            Kuerzel = String.Empty
            pFarbe = String.Empty
            mFarbe = String.Empty
            TristimulusPrefix = String.Empty
            ChromaticityPrefix = String.Empty
            StartWL = String.Empty
            AlterName = String.Empty
            FirstCuvette = String.Empty
            CieLabRefPfad = String.Empty
            RefName = Nothing
            Test_Version = Nothing
            CustomName = Nothing
            FavoritePath = Nothing
            Kuerzel = Nothing
            pFarbe = Nothing
            mFarbe = Nothing
            TristimulusPrefix = Nothing
            ChromaticityPrefix = Nothing
            StartWL = Nothing
            AlterName = Nothing
            FirstCuvette = Nothing
            CieLabRefPfad = Nothing
            ' IsCalculated, IsSaved, UncheckChkDelta and ListIsActive are set to False explicitly.
            ' For a Boolean, Nothing would give the same value.
            IsCalculated = False
            Nullwerte = Nothing
            IsSaved = False
            UncheckChkDelta = False
            ListIsActive = False
            ' The custom factors are reset together with the CIE factors and the Xn/Yn/Zn sets for
            ' the standard, FL11, Dev and A variants below.
            customX2 = Nothing
            customZ2 = Nothing
            customX10 = Nothing
            customZ10 = Nothing

            CIEFaktor = Nothing
            CIEFaktorFL11 = Nothing
            CIEFaktorDev = Nothing
            CIEFaktorA = Nothing
            VarPos = Nothing
            AktuellesLicht = Nothing
            LetztesLicht = Nothing
            Xn = Nothing
            Yn = Nothing
            Zn = Nothing
            XnFL11 = Nothing
            YnFL11 = Nothing
            ZnFL11 = Nothing
            XnDev = Nothing
            YnDev = Nothing
            ZnDev = Nothing
            XnA = Nothing
            YnA = Nothing
            ZnA = Nothing

            Truebung = Nothing

            ' The difference components and the DeltaGrenze limit are cleared, so no later
            ' comparison can reuse an old threshold.
            dL = Nothing
            da = Nothing
            db = Nothing
            du = Nothing
            dv = Nothing
            dC = Nothing
            dH = Nothing
            dCuv = Nothing
            dHuv = Nothing
            dHH = Nothing
            dEuv = Nothing
            DeltaGrenze = Nothing

            ' The counters, indexes and state flags return to their default values. Loops or
            ' checks that rely on a zero start value will begin from zero again.
            Verduennungsfaktor = Nothing
            RunList = Nothing
            AlleFarbzahlenZeigen = Nothing
            boolSaveRefEnabled = Nothing
            NullIstSchonDa = Nothing
            KlettMax = Nothing
            Seite = Nothing
            Messzaehler = Nothing
            TestZaehler = Nothing
            ActPos = Nothing
            IsActivated = Nothing
            MaxRowIndex = Nothing
            Intern = Nothing
            NullIsMeasured = Nothing

            RefIsSelected = Nothing
            ShowSecret = Nothing
            CuvetteIsSet = Nothing

            Decimals = Nothing
            TestIsMeasured = Nothing
            Counter = Nothing

            AnzahlSeiten = Nothing

            KuevettenIndex = Nothing

            ' MessungLaeuft and Abbrechen are reset together. A later run therefore starts neither
            ' marked as running nor as cancelled.
            MessungLaeuft = Nothing
            Abbrechen = Nothing
            FlowCellCounter = Nothing
            SavedRefDEIndex = Nothing
            '
            PM = Nothing
            ' MyParent is released only at the end because steps 107, 128 and 144 call into it.
            ' Moving this line earlier would raise a NullReferenceException at the first of those
            ' calls.
            MyParent = Nothing
            CI = Nothing

        Catch ex As Exception
            ' Any exception stops Cleanup at the failing step. Everything after that step keeps
            ' its current value, and the error is passed to WriteError with the label "Sub
            ' Cleanup".
            WriteError("Sub Cleanup", ex)
        End Try
    End Sub

#Region " Savefavorites "

    ''' <summary>
    ''' Persists the favourites table to FavoritePath, using the table as it stands when called. It
    ''' must run before Cleanup disposes dtFavoriten.
    ''' </summary>
    Private Sub SaveFavorites()
        Try
            ' A missing or empty table is not written at all. In that case no call to WriteXml is
            ' made and no existing file is touched.
            If Not dtFavoriten Is Nothing AndAlso dtFavoriten.Rows.Count > 0 Then
                ' WriteSchema embeds the table's schema in the XML. The file can then be read back
                ' with its column definitions, not just its values.
                dtFavoriten.WriteXml(FavoritePath, XmlWriteMode.WriteSchema)
            End If
        Catch ex As Exception
            ' Errors from WriteXml, such as an unusable FavoritePath, are reported through
            ' WriteError and are not rethrown. Cleanup therefore carries on after a failed save.
            WriteError("Sub SaveFavorites", ex)
        End Try
    End Sub


#End Region

#End Region

#End Region

End Class
