Imports System.IO
Imports System.Math

Module CalibrateChannelsModule

    Public Function CalibrateChannelsOnInIt() As Boolean
        Try
            Dim i, j As Integer

            ' When Groupfourierflag is set, no analysis runs and the list shows the values already
            ' held.
            If Not Groupfourierflag Then
                j = -1

                For i = 0 To dataDescriptor.o_data.ccnt - 1
                    If dataDescriptor.sigrec(i).flags = SIGREC_FLAG.SIGF_ACTIVE Then
                        ' j numbers active channels only; Buffoffset, Temptrms and Temphd are
                        ' indexed by it.
                        j = j + 1
                        ' GetSignalData reads Buff_offset, so it must be set before
                        ' DoSingleFourier.
                        CC.Buff_offset = Buffoffset(j)
                        PolyCalibMainFrm.DataLoadProgressBar.Increment(5)
                        ' Bit 32768 of primary selects the DC analysis (type 5). Otherwise the AC
                        ' analysis with phase and distortion runs (type 4).
                        If dataDescriptor.sigrec(i).vdata.asets.primary And 32768 Then
                            DoSingleFourier(5)
                        Else
                            DoSingleFourier(4)
                        End If

                        ' Divided by 16 because the samples keep only the bits above the low four.
                        Temptrms(j) = CC.Trms / 16
                        Temphd(j) = CC.Distortion
                        Tempdcb(j) = CC.Dcbias / 16
                    End If
                Next
            End If
            PolyCalibMainFrm.DataLoadProgressBar.Value = PolyCalibMainFrm.DataLoadProgressBar.Maximum
            DisplayChannelsInSelectionListBox()

            PolyCalibMainFrm.DataLoadProgressBar.Visible = False
            Return True
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": CalibrateChannelsOnInIt exception: " + exc.Message)
        End Try
    End Function

    Public Function DoSingleFourier(ByVal type As Integer) As Integer
        Dim returnvalue As Integer

        Try
            Dim i As Integer

            ' Results are cleared first, so a step that returns -1 leaves zeros rather than the
            ' previous channel's values.
            For i = 0 To 77
                CC.C_term(i, 0) = 0.0#
                CC.C_term(i, 1) = 0.0#
                CC.Combined_c_term(i) = 0.0#
                CC.Percent(i) = 0.0#
                CC.Phase_angle(i) = 0.0#
                CC.Sum_of_squares(i) = 0.0#
                CC.Sum_total_rms_upto(i) = 0.0#
            Next
            CC.Sum_nonfund_coeff_squared = 0.0#
            CC.Trms = 0.0#
            CC.Dcbias = 0.0#
            CC.Distortion = 0.0#

            ' Order matters: CutSlices sets Num_data_points and the factors that GetSignalData and
            ' DoFourier read.
            returnvalue = CutSlices()

            If returnvalue = -1 Then
                Return -1
            End If
            returnvalue = GetSignalData(Startscan, record_name)

            If returnvalue = -1 Then
                Return -1
            End If
            returnvalue = DoFourier()

            If returnvalue = -1 Then
                Return -1
            End If
            CalculateCTerms(type)

            Return 1
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": DoSingleFourier exception: " + exc.Message)
        End Try
    End Function

    Public Function CutSlices() As Integer

        Dim n As Integer
        Dim value As Single

        Try

            If dataDescriptor.o_data.rate Then
                '   Calculate the max harmonic allowed, and the number of scans to get.

                value = dataDescriptor.o_data.rate / Hertz / 2

                ' This is half the samples per cycle: rate 1000 at 50 Hz gives a Max_harmonic of
                ' 10. It is capped at 78, the last harmonic C_term and the sums hold: rate 8640 at
                ' 50 Hz gives 86, kept as 78.
                n = CInt(value)

                ' CInt rounds halves to even; this bump makes exact halves round up. Rate 500 at
                ' 100 Hz gives 2.5, which CInt makes 2 and this makes 3.
                If value - n >= 0.5 Then
                    n = n + 1
                End If
                CC.Max_harmonic = Min(n, 78)

                ' Ten cycles of Hertz: rate 1000 at 50 Hz gives 200 points.
                value = dataDescriptor.o_data.rate * 10 / Hertz

                n = CInt(value)

                If value - n >= 0.5 Then
                    n = n + 1
                End If
                CC.Num_data_points = n
                ' Both values are already stored when this check returns -1, but factoring is
                ' skipped.
                If dataDescriptor.o_data.rate > 9360 Then
                    MessageBox.Show(("Fourier analysis can only be done on SCAN RATES of less than 9360"), _
                                    "Calib Windows Application", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                    Return -1
                End If

                '   Store indicies of prime factors of num_data_points in descending order.

                CC.P1 = CC.Num_data_points
                CC.P2 = 1
                CC.P3 = 1

                '   Store indicies of the prime factors of frequency in ascending order.

                CC.Q1 = 1
                CC.Q2 = 1
                CC.Q3 = 1
                n = FactorUp(3)
                CC.Q1 = n
                CC.P3 = n
                ' Each factor is divided out of P1 before the next FactorUp or FactorDown call,
                ' because those read CC.P1. P1·P2·P3 always stays equal to Num_data_points. For
                ' 200 points: Q1 = P3 = 2, then Q2 = P2 = 5, then a factor 2 makes Q2 = P2 = 10.
                ' The last 2 is refused because 20 > 16, leaving P1 = 10, and 10 × 10 × 2 = 200.
                CC.P1 = CC.P1 / n

                n = FactorDown(13)
                If n > 1 Then
                    CC.Q2 = n
                    CC.P2 = n
                    CC.P1 = CC.P1 / n

                    n = FactorUp(7)
                    ' Q2 is kept at 16 or less.
                    If (n > 1) And (CC.Q2 * n <= 16) Then
                        CC.Q2 = CC.Q2 * n
                        CC.P2 = CC.P2 * n
                        CC.P1 = CC.P1 / n

                        n = FactorUp(5)
                        If (n > 1) And (CC.Q2 * n <= 16) Then
                            CC.Q2 = CC.Q2 * n
                            CC.P2 = CC.P2 * n
                            CC.P1 = CC.P1 / n
                        End If
                    End If
                End If


                '   Choose the harmonic limit, and store indicies of these factors.

                CC.Q3 = CInt(Floor(CC.Max_harmonic / CC.Q1 / CC.Q2)) + 1

                ' Q3 is chosen so Q1·Q2·Q3 exceeds Max_harmonic, which covers harmonics 0 to
                ' Max_harmonic. The caps keep the largest harmonic index, Q1·Q2·Q3 - 1, inside
                ' C_term's 0 to 77. For Max_harmonic 10, Q1 2 and Q2 10, Q3 is 1, giving 20 slots.
                ' Q1 ≤ 3 and Q2 ≤ 16 keep Q1·Q2 at 48 or less, so Q3 never drops below 1.
                If CC.Q3 > 77 Then
                    CC.Q3 = 77
                End If

                While CC.Q1 * CC.Q2 * CC.Q3 > 77
                    CC.Q3 = CC.Q3 - 1
                End While
                Return 1
            End If
            Exit Function
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": CutSlices exception: " + exc.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the smallest of 2, 3, 5, 7, 11 and 13 that is no larger than limit and divides
    ''' CC.P1, else 1.
    ''' </summary>
    Public Function FactorUp(ByVal limit As Integer) As Integer


        Try
            If (2 <= limit) And (CC.P1 Mod 2 = 0) Then
                Return CShort(2)
            End If

            If (3 <= limit) And (CC.P1 Mod 3 = 0) Then
                Return CShort(3)
            End If

            If (5 <= limit) And (CC.P1 Mod 5 = 0) Then
                Return CShort(5)
            End If

            If (7 <= limit) And (CC.P1 Mod 7 = 0) Then
                Return CShort(7)
            End If

            If (11 <= limit) And (CC.P1 Mod 11 = 0) Then
                Return CShort(11)
            End If

            If (13 <= limit) And (CC.P1 Mod 13 = 0) Then
                Return CShort(13)
            End If

            Return CShort(1)
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": FactorUp exception: " + exc.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as FactorUp, but returns the largest such prime.
    ''' </summary>
    Public Function FactorDown(ByVal limit As Integer) As Integer
        Try
            If (13 <= limit) And (CC.P1 Mod 13 = 0) Then
                Return CShort(13)
            End If

            If (11 <= limit) And (CC.P1 Mod 11 = 0) Then
                Return CShort(11)
            End If

            If (7 <= limit) And (CC.P1 Mod 7 = 0) Then
                Return CShort(7)
            End If

            If (5 <= limit) And (CC.P1 Mod 5 = 0) Then
                Return CShort(5)
            End If

            If (3 <= limit) And (CC.P1 Mod 3 = 0) Then
                Return CShort(3)
            End If

            If (2 <= limit) And (CC.P1 Mod 2 = 0) Then
                Return CShort(2)
            End If

            Return CShort(1)
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": FactorDown exception: " + exc.Message)
        End Try
    End Function

    Public Function GetSignalData(ByVal time_scan As Long, ByVal a_fault As String) As Integer
        '{
        '   This function resets CC.F[] to 0.  It cuts scans from the XFile and
        '   stores the values of the signal in CC.F[].  (CC.F[] is the term
        '   f(t) in the Fourier analysis.)
        '}
        Dim InFile As BinaryReader = Nothing
        Try
            Dim i, j As Integer
            Dim buff( 76) As Short
            Dim scan As Long
            Dim FaultStream As FileStream
            Dim scan_no, k_word As Integer

            ' An empty name returns 0 before CC.F is cleared. DoSingleFourier stops only on -1.
            If a_fault = "" Then
                Return 0
            End If

            CC.Scan_width = dataDescriptor.o_data.ccnt * 2  '{2 bytes per word * ccnt words}
            For i = 0 To 1999
                CC.F(i) = 0
            Next
            Try

                FaultStream = New FileStream(a_fault, FileMode.Open, FileAccess.Read)
            Catch exc As Exception

                sw.WriteLine(Now.ToString + ": GetSignalData x01 reading Exception: : " + exc.Message)
                Return -1
            End Try

            InFile = New BinaryReader(FaultStream)

            scan_no = 1
            ' Skips Numheaderscans + time_scan - 1 scans, so a time_scan of 1 starts right after
            ' the header.
            For scan = 0 To Numheaderscans + time_scan - 1 - 1
                For j = 0 To CC.Scan_width \ 2 - 1
                    If j <= 75 Then
                        buff(j) = InFile.ReadInt16()
                Else
                        Exit For
                    End If
                Next
                ' An absolute seek to the start of the next scan keeps reads aligned, whatever the
                ' inner loop consumed. scan_no counts scans from the start of the file.
                InFile.BaseStream.Seek(CC.Scan_width * scan_no, SeekOrigin.Begin)
                scan_no += 1
            Next

            For i = 0 To CC.Num_data_points - 1
                For j = 0 To CC.Scan_width \ 2 - 1
                    If FaultStream.Position >= InFile.BaseStream.Length Then
                        Exit For
                    Else
                        If j <= 75 Then
                            buff(j) = InFile.ReadInt16()
                    End If
                End If
                Next

                InFile.BaseStream.Seek(CC.Scan_width * scan_no, SeekOrigin.Begin)
                ' A For loop that runs to the end leaves j at Scan_width \ 2, the words in a scan.
                ' Only the end-of-file exit leaves it lower, which is how a short scan is caught.
                k_word = j

                If k_word <> CC.Scan_width \ 2 Then
                    MessageBox.Show(("Insufficient data scans following starting time in " & X01Rec & "."), _
                                    "Calib Windows Application", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)

                    InFile.Close()
                    Return -1
                End If

                ' Buff_offset picks the channel's word within the scan. Only words 0 to 75 are
                ' read.
                CC.F(i) = buff(CC.Buff_offset)

                If CC.F(i) >= (UShort2Short(32768)) Then
                    If (CC.F(i) > 32767) Or (CC.F(i) < -32768) Then
                        CC.F(i) = UShort2Short(CC.F(i) - 32768)
                    Else
                        If CC.F(i) - 32768 < -(32768) Then
                            CC.F(i) = CShort(Short2UShort((Integer2Short(CC.F(i) - 32768))))
                        Else
                            CC.F(i) = CC.F(i) - 32768
                        End If
                    End If
                Else
                    CC.F(i) = 32768 - CC.F(i)
                End If
                ' 65520 is 0xFFF0, which clears the low four bits: 0x1237 becomes 0x1230. The
                ' division by 16 in CalibrateChannelsOnInIt scales results back to units of the
                ' upper twelve bits.
                CC.F(i) = UShort2Short(CUShort(CC.F(i) And 65520))


                scan_no = scan_no + 1
            Next

            InFile.Close()
            Return 1
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": GetSignalData exception: " + exc.Message)
            If InFile IsNot Nothing Then InFile.Close()
        End Try

    End Function

    Public Function DoFourier() As Integer

        Try
            '   This function does the Fourier analysis.

            '   Initialize arrays to zero.
            Dim i As Integer
            Dim hj As Integer
            Dim iq1 As Integer
            Dim iq2 As Integer
            Dim iq3 As Integer
            Dim ij As Integer

            ' Each of U0, U1 and U2 must exist before the sums; any missing one stops the analysis
            ' with -1.
            If CC.U2 Is Nothing Then
                MessageBox.Show(("Insufficient memory for Fourier calculation"), _
                                "Calib Windows Application", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                Return -1
            End If
            If CC.U1 Is Nothing Then
                MessageBox.Show(("Insufficient memory for Fourier calculation"), _
                                "Calib Windows Application", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                Return -1
            End If
            If CC.U0 Is Nothing Then
                MessageBox.Show(("Insufficient memory for Fourier calculation"), _
                                "Calib Windows Application", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                Return -1
            End If

            For iq1 = 0 To CC.Q1 - 1
                For iq2 = 0 To CC.Q2 - 1
                    For iq3 = 0 To CC.Q3 - 1
                        For ij = 0 To 1
                            CC.U2(iq1, iq2, iq3, ij) = 0.0#
                        Next
                    Next
                Next
            Next
            '   Store n-th roots of unity (W, R, T, N, S, M, U2[2][2], U1[0], U0[0]).
            '   Total number of store variables: Q1*Q2*Q3 + P1*P2*Q1 + 12

            WCalc(1, CC.W)
            ' With w the WCalc root, these are W = w, R = w^P1, T = w^(P1·P2), N = w^Q1, S =
            ' w^(Q1·P1) and M = w^(Q1·Q2). The exponents match the sample index i0 + P1·i1 +
            ' P1·P2·ip3 and the harmonic index iq1 + Q1·iq2 + Q1·Q2·iq3.
            WCalc(CC.P1, CC.R)
            WCalc(CC.P1 * CC.P2, CC.T)
            WCalc(CC.Q1, CC.N)
            WCalc(CC.Q1 * CC.P1, CC.S)
            WCalc(CC.Q1 * CC.Q2, CC.M)
            ' GetU2 advances AA, BB and CC once per ip1, so they must be reset to 1 before each
            ' call. U2 was zeroed above because GetU2 only adds into it.
            CC.AA(0) = 1.0#
            CC.BB(0) = 1.0#
            CC.CC(0) = 1.0#
            CC.AA(1) = 0.0#
            CC.BB(1) = 0.0#
            CC.CC(1) = 0.0#

            GetU2()

            For i = 0 To 77
                CC.C_term(i, 0) = 0.0#
                CC.C_term(i, 1) = 0.0#
            Next

            For iq1 = 0 To CC.Q1 - 1
                For iq2 = 0 To CC.Q2 - 1
                    For iq3 = 0 To CC.Q3 - 1
                        hj = iq1 + CC.Q1 * iq2 + CC.Q1 * CC.Q2 * iq3
                        ' Scaling by 2/N turns the sums into cosine and sine amplitudes. For
                        ' harmonic 0 it gives twice the mean, which CalculateCTerms halves.
                        CC.C_term(hj, 0) = 2.0# * CC.U2(iq1, iq2, iq3, 0) / CC.Num_data_points
                        CC.C_term(hj, 1) = 2.0# * CC.U2(iq1, iq2, iq3, 1) / CC.Num_data_points

                    Next iq3
                Next iq2
            Next iq1
            Return 1
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": DoFourier exception: " + exc.Message)
        End Try
    End Function

    Public Function WCalc(ByVal power As Integer, ByVal store_array() As Double)
        Try
            '   Power and factor are integers. Angle, store_array, term1, and term2 are
            '   doubles.

            Dim term2(2) As Double
            Dim ang As Double
            Dim ipow As Integer

            If store_array Is Nothing Then Exit Function

            store_array(0) = Cos(0.0#)
            store_array(1) = Sin(0.0#)

            ' 62.8318 is 10 × 2π to four decimals. Num_data_points spans ten cycles of Hertz, so
            ' harmonic k falls on DFT bin 10k. For 200 points the angle is about -0.31416 rad.
            ' Repeated multiplication below leaves this root raised to power in the caller's
            ' array.
            ang = 62.8318 / CC.Num_data_points * -1
            term2(0) = Cos(ang)
            term2(1) = Sin(ang)

            If power >= 1 Then

                For ipow = 1 To power
                    ComplexMultiply(store_array, term2, store_array)
                Next
            End If
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": WCalc exception: " + exc.Message)
        End Try
    End Function

    Public Function ComplexMultiply(ByVal a_term As Double(), ByVal b_term As Double(), ByVal g_term As Double())
        Try

            ' The product goes through temp_term before it is written, so g_term may be the same
            ' array as a_term or b_term. GetU2, GetU1 and GetU0 rely on this to multiply V, Y, Z
            ' and X in place.
            Dim temp_term(2) As Double

            If a_term Is Nothing Then Exit Function

            temp_term(0) = a_term(0) * b_term(0) - a_term(1) * b_term(1)
            temp_term(1) = a_term(1) * b_term(0) + a_term(0) * b_term(1)
            g_term(0) = temp_term(0)
            g_term(1) = temp_term(1)
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": ComplexMultiply exception: " + exc.Message)
        End Try
    End Function

    Public Function GetU2()
        Try

            '   This function returns a value of the function U2.

            Dim iq3 As Integer
            Dim iq1 As Integer
            Dim ip1 As Integer
            Dim iq2 As Integer

            ' Y and Z restart from CC and BB for each ip1. GetU1 then advances them per ip2.
            For ip1 = 0 To CC.P1 - 1
                CC.Y(0) = CC.CC(0)
                CC.Z(0) = CC.BB(0)
                CC.Y(1) = CC.CC(1)
                CC.Z(1) = CC.BB(1)

                GetU1(ip1)
                For iq1 = 0 To CC.Q1 - 1
                    For iq2 = 0 To CC.Q2 - 1
                        CC.V(0) = CC.U1(iq1, iq2, 0)
                        CC.V(1) = CC.U1(iq1, iq2, 1)

                        For iq3 = 0 To CC.Q3 - 1
                            CC.U2(iq1, iq2, iq3, 0) = CC.U2(iq1, iq2, iq3, 0) + CC.V(0)
                            CC.U2(iq1, iq2, iq3, 1) = CC.U2(iq1, iq2, iq3, 1) + CC.V(1)
                            ComplexMultiply(CC.V, CC.AA, CC.V)
                        Next
                    Next
                Next
                ComplexMultiply(CC.CC, CC.W, CC.CC)
                ComplexMultiply(CC.BB, CC.N, CC.BB)
                ComplexMultiply(CC.AA, CC.M, CC.AA)
            Next
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": GetU2 exception: " + exc.Message)
        End Try
    End Function

    Public Function GetU1(ByVal i0 As Integer)
        Try
            Dim iq1, iq2, ip2 As Integer

            For iq1 = 0 To CC.Q1 - 1
                For iq2 = 0 To CC.Q2 - 1
                    CC.U1(iq1, iq2, 0) = 0.0#
                    CC.U1(iq1, iq2, 1) = 0.0#
                Next
            Next

            For ip2 = 0 To CC.P2 - 1
                CC.X(0) = CC.Y(0)
                CC.X(1) = CC.Y(1)
                GetU0(i0, ip2)

                For iq1 = 0 To CC.Q1 - 1
                    CC.V(0) = CC.U0(iq1, 0)
                    CC.V(1) = CC.U0(iq1, 1)

                    For iq2 = 0 To CC.Q2 - 1
                        CC.U1(iq1, iq2, 0) = CC.U1(iq1, iq2, 0) + CC.V(0)
                        CC.U1(iq1, iq2, 1) = CC.U1(iq1, iq2, 1) + CC.V(1)
                        ComplexMultiply(CC.V, CC.Z, CC.V)
                    Next
                Next
                ComplexMultiply(CC.Y, CC.R, CC.Y)
                ComplexMultiply(CC.Z, CC.S, CC.Z)
            Next
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": GetU1 exception: " + exc.Message)
        End Try
    End Function

    Public Function GetU0(ByVal i0 As Integer, ByVal i1 As Integer)
        Dim iq1, iq2, ip3 As Integer
        Dim ix As Integer

        Try

            For iq1 = 0 To CC.Q1 - 1
                CC.U0(iq1, 0) = 0.0#
                CC.U0(iq1, 1) = 0.0#
            Next

            For ip3 = 0 To CC.P3 - 1
                ' ix reaches P1·P2·P3 - 1 = Num_data_points - 1, so it stays inside CC.F's 2000
                ' slots only while Num_data_points is 2000 or less.
                ix = i0 + CC.P1 * i1 + CC.P1 * CC.P2 * ip3
                CC.V(0) = CC.F(ix)
                CC.V(1) = 0.0#

                ' This loop runs over P3 but fills U0 slots sized by Q1. That works only because
                ' CutSlices always sets P3 equal to Q1.
                For iq2 = 0 To CC.P3 - 1
                    CC.U0(iq2, 0) = CC.U0(iq2, 0) + CC.V(0)
                    CC.U0(iq2, 1) = CC.U0(iq2, 1) + CC.V(1)

                    ComplexMultiply(CC.V, CC.X, CC.V)
                Next
                ComplexMultiply(CC.X, CC.T, CC.X)
            Next
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": GetU0 exception: " + exc.Message)
        End Try
    End Function

    Public Function CalculateCTerms(ByVal calculation_type As Integer)
        '{This function does the rest of the Fourier analysis.}


        '   Necessary calculations for Fourier coeffecients of the model.  Note that
        '   the change of variable (p = angle) is being done in this part of the
        '   calculation.  This part of the calculation is isolated at the end since
        '   it is not necessary for finding the coefficients of the data. (In fact
        '   if only the phase is desired, this is a complete waste of time.)  The
        '   desired coeffecients are the A_n and B_n given in the model equation.

        Dim i As Short

        Try

            ' Only type 4 gets phase angles and distortion; type 5 leaves Distortion at 0.
            If calculation_type = 4 Then

                '       Find phase angle in degrees.

                For i = 1 To CC.Max_harmonic
                    If fabs(CC.C_term(i, 0)) <= 0.000001 Then
                        If fabs(CC.C_term(i, 1)) <= 0.000001 Then
                            CC.Phase_angle(i) = 0.0#
                        Else
                            If CC.C_term(i, 1) > 0.0# Then
                                CC.Phase_angle(i) = 90.0#
                            Else
                                If CC.C_term(i, 1) < 0.0# Then
                                    CC.Phase_angle(i) = -90.0#
                                End If
                            End If
                        End If
                    Else
                        ' 57.2958279 converts radians to degrees. Atan gives -90 to 90, and the
                        ' checks below move the result into 0 to 360 by quadrant. For example,
                        ' C_term(i,0) = -1 and C_term(i,1) = 1 give -45, which becomes 135.
                        CC.Phase_angle(i) = Atan(CC.C_term(i, 1) / CC.C_term(i, 0)) * 57.2958279
                    End If

                    If CC.C_term(i, 0) >= 0.0# Then
                        If CC.C_term(i, 1) < 0.0# Then
                            CC.Phase_angle(i) = 360.0# + CC.Phase_angle(i)
                        End If
                    Else
                        CC.Phase_angle(i) = 180.0# + CC.Phase_angle(i)
                    End If
                Next i

            End If
            '   Calculate the sum of the squares of the C-terms.
            CC.C_term(0, 0) = CC.C_term(0, 0) / 2.0#
            CC.Sum_of_squares(0) = (CC.C_term(0, 0) * CC.C_term(0, 0))
            CC.Combined_c_term(0) = Math.Sqrt(CC.Sum_of_squares(0))

            ' Sum_total_rms_upto(0) stays 0 from the reset in DoSingleFourier, so the running sum
            ' and Trms leave out the DC term.
            For i = 1 To CC.Max_harmonic
                CC.Sum_of_squares(i) = CC.C_term(i, 0) * CC.C_term(i, 0) + CC.C_term(i, 1) * CC.C_term(i, 1)
                CC.Combined_c_term(i) = Math.Sqrt(CC.Sum_of_squares(i))

                '   Now find total RMS amplitude and percent of total RMS.
                CC.Sum_total_rms_upto(i) = CC.Sum_total_rms_upto(i - 1) + CC.Sum_of_squares(i)
            Next

            '   Calculate the fraction of distortion as the sum of the squares of the non-
            '   fundamental terms divided by the fundamental term.
            CC.Sum_nonfund_coeff_squared = CC.Sum_total_rms_upto(CC.Max_harmonic) - CC.Sum_of_squares(1)

            '   Now calculate total RMS amplitude.
            CC.Trms = Math.Sqrt(CC.Sum_total_rms_upto(CC.Max_harmonic)) / 1.414213562

            CC.Dcbias = CC.C_term(0, 0)
            If calculation_type = 4 Then
                '       Calculate the fraction of distortion.

                If CC.Sum_of_squares(1) < 0.000001 Then
                    ' 10000 marks a fundamental too small to divide by; larger results are capped
                    ' at the same value.
                    CC.Distortion = 10000.0#
                Else
                    ' Distortion is a percentage. A fundamental of amplitude 100 with other
                    ' harmonics' squares summing to 25 gives sqrt(25/10000) × 100 = 5.
                    CC.Distortion = Math.Sqrt(CC.Sum_nonfund_coeff_squared / CC.Sum_of_squares(1)) * 100.0#
                End If
                If CC.Distortion > 10000.0# Then
                    '   This is sort of bogus but makes the database fit better.
                    CC.Distortion = 10000.0#
                End If
            Else
                CC.Distortion = 0.0#
            End If

            ' This overwrites Sum_of_squares and Sum_total_rms_upto with RMS values (amplitude /
            ' √2) in place. Distortion and Trms above must be computed before this loop.
            For i = 1 To CC.Max_harmonic
                CC.Sum_of_squares(i) = Math.Sqrt(CC.Sum_of_squares(i)) / 1.414213562
                CC.Sum_total_rms_upto(i) = Math.Sqrt(CC.Sum_total_rms_upto(i)) / 1.414213562
            Next

            '   Calculate the percent of the total RMS.
            For i = 1 To CC.Max_harmonic
                If fabs(CC.Sum_total_rms_upto(CC.Max_harmonic)) <= 0.00001 _
                        Then
                    ' 10000 stands in for the percentage when the total RMS is about zero.
                    CC.Percent(i) = 10000.0#
                Else
                    CC.Percent(i) = CC.Combined_c_term(i) / 1.414213562 / CC.Sum_total_rms_upto(CC.Max_harmonic) * 100.0#
                End If
            Next

        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": CalculateCTerms exception: " + exc.Message)
        End Try

    End Function

    Public Function fabs(ByVal d As Double) As Double
        Try
            If d < 0 Then
                d = -d
            End If
            Return d
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": fabs exception: " + exc.Message)
        End Try
    End Function

    Public Function DisplayChannelsInSelectionListBox()
        Dim i, j As Integer
        Dim a_term As Double
        Dim lvItem As ListViewItem

        Try
            '   Loop through the datadescriptor.o_data.sigrec structure and display all the channels with
            '   current readings with the initial label and current input
            '   scale factor.
            '   Clear the list box that shows the channels to calibrate.
            PolyCalibMainFrm.CalibrateChannelsListview.Items.Clear()
            '   Set the flag to indicate no channels found yet.
            j = -1
            For i = 0 To dataDescriptor.o_data.ccnt - 1
                lvItem = New ListViewItem
                If dataDescriptor.sigrec(i).flags = SIGREC_FLAG.SIGF_ACTIVE Then
                    j = j + 1

                    lvItem.Text = New String(dataDescriptor.sigrec(i).glable)
                    ' THIS CALCULATION IS DIFFERENT THAN IN THE CALC_CHNVAL FUNCTION
                    a_term = 5 / dataDescriptor.sigrec(i).vdata.asets.secondary / 2048

                    ' DC channels show the scaled DC bias. Others show the peak, RMS × √2, cut to
                    ' seven characters of its text before formatting. The text has no exponent, so
                    ' 0.0000863 is cut to 0.00008. a_term is 5 / secondary / 2048 per count: a
                    ' secondary of 2 gives about 0.00122.
                    If dataDescriptor.sigrec(i).vdata.asets.primary And 32768 Then

                        a_term *= Tempdcb(j)

                    Else

                        If a_term * Temptrms(j) * 1.414213562 = 0.0# Then
                            a_term = 0.0#
                        Else
                            a_term = CDbl(Left((a_term * Temptrms(j) * 1.414213562).ToString("0.###############"), 7))
                        End If

                    End If
                    lvItem.SubItems.Add(a_term.ToString("0.0"))
                    PolyCalibMainFrm.AddItemToCalibrateChannelsListview(lvItem)
                End If
            Next
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": DisplayChannelsInSelectionListBox exception: " + exc.Message)
        End Try
    End Function

    Public Function DisplayCalibInProcessListBox()
        Dim j As Integer
        Dim i As Integer
        Dim CalibFactor As Single
        Dim szComplete As String
        Dim newvalue As Double
        Dim szUnits As String
        Dim k As Integer
        Dim wFactor As Double
        Dim lvItem As ListViewItem

        Try
            For j = 0 To Numberofanalogchannels - 1
                lvItem = New ListViewItem
                ' Only channels marked -1 in Processedindexbuffer are listed.
                If Processedindexbuffer(j) = -1 Then

                    ' Start assembling the string that will show in the list box.
                    ' This will include the energy content (if necessary), harmonic distortion,
                    ' and the input.
                    szComplete = ""

                    szUnits = ""
                    For i = 0 To 9
                        szUnits += Graphchannellabel(j, i)
                    Next

                    lvItem.Text = szUnits
                    CalibFactor = 5 / Tempsecondarycalib(j) / 2048

                    newvalue = Tempdcb(j) * CalibFactor
                    lvItem.SubItems.Add(newvalue.ToString("0.0"))

                    ' Add the harmonic distortion to the string.
                    lvItem.SubItems.Add(Temphd(j).ToString("0.0"))

                    ' THIS NO LONGER USES THE FACTOR (2**11) so the input parameters must be the USERS
                    ' calibrated values.
                    newvalue = CSng(Tempsignalinput(j))
                    lvItem.SubItems.Add(newvalue.ToString("0.0"))

                    ' Now find the values of the unknown parameter, and add this to a string.
                    ' wFactor is the weighting factor used to find the value of the
                    ' noise threshold value.
                    ' Adjust the units if necessary, then add units to complete the string.
                    wFactor = (2048 * (5 / Tempsecondarycalib(j) / 2048))
                    lvItem.SubItems.Add(wFactor.ToString("0.0"))

                    szUnits = ""
                    For k = 0 To dataDescriptor.sigrec(j).vdata.asets.gunits.Length - 1
                        szUnits += Tempgraphunits(j, k)
                    Next
                    lvItem.SubItems.Add(szUnits)

                    ' Add this string to the Analysis list box.
                    PolyCalibMainFrm.CalibratedChannelsListView.BeginUpdate()
                    PolyCalibMainFrm.CalibratedChannelsListView.Items.Add(lvItem)
                    PolyCalibMainFrm.CalibratedChannelsListView.EndUpdate()

                End If
            Next
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": DisplayCalibInProcessListBox exception: " + exc.Message)
        End Try
    End Function

    Public Function DoCalib(ByVal type As Integer)
        '{This function is only called when CC.primary is less than 0x4000.}
        '{if(CC.Secondary < 256) alert user(otherwise we hit limit of 255);}
        Try
            ' Both start at the 1e-6 floor, so every early exit leaves that value.
            CC.Calib = 0.000001
            CC.Secondarycalib = 0.000001

            '{The above is based on the calib file created from a calib signal.}
            '   In the following the CC.Combined_c_term[] corresponds to Aref.
            Dim newPercent As Double = 0.0#

            If type = 5 Then
                newPercent = CC.Combined_c_term(0)
            Else
                Dim j As Integer
                For j = 1 To CC.Max_harmonic
                    newPercent = newPercent + (CC.Combined_c_term(j) * CC.Combined_c_term(j))
                Next
                newPercent = Math.Sqrt(newPercent) / 1.414213562
            End If
            '   This is Signal input value entered originally
            If CDbl(stxt) = 0.0# Then
                Exit Function
            Else
                If type = 5 Then
                    CC.Secondarycalib = newPercent * 10 / (CDbl(stxt) * 65536)
                Else
                    ' For type 4, newPercent is an RMS value; multiplying by √2 turns it into a
                    ' peak before scaling. Type 5 uses Combined_c_term(0), the absolute mean.
                    CC.Secondarycalib = newPercent * 10 * 1.414213562 / (CDbl(stxt) * 65536)
                End If
                If CC.Secondarycalib < 0.000001 Then
                    CC.Secondarycalib = 0.000001
                End If
                If CC.Secondary = 0 Then
                    Exit Function
                End If


                Dim UnKnownGaugeFactor As Integer

                ' This is Primary's low 14 bits over Secondary's low 8 bits, rounded by CInt with
                ' halves going to even. Primary 1000 and Secondary 4 give 250, so Calib =
                ' Secondarycalib / 250.
                UnKnownGaugeFactor = CInt((CC.Primary And 16383) / (CC.Secondary And 255))

                '   This is the main conversion factor based on the gauge factors for the calibration.
                CC.Calib = CC.Secondarycalib / UnKnownGaugeFactor

                '   AFTER CC.prim, CC.Calib, and CC.Secondarycalib have been calculated (or
                '   looked up) we can then convert the Fourier coefficients to field values
                '   using the following factor.
            End If

            Exit Function
        Catch exc As Exception
            sw.WriteLine(Now.ToString + ": DoCalib exception: " + exc.Message)
        End Try
    End Function


    Public Function DoAnalysis() As Integer

        Try
            ' ar takes precedence over dr. If neither is set, the function returns 1 with nothing
            ' analysed.
            If ar Then
                If DoSingleFourier(4) = -1 Then Return -1
                DoCalib(4)
            ElseIf dr Then

                If DoSingleFourier(5) = -1 Then Return -1

                DoCalib(5)
            End If

            Return 1
        Catch exc As Exception
            sw.WriteLine(Now.ToString & ": DoAnalysis exception: " & exc.Message)

        End Try
    End Function


End Module
