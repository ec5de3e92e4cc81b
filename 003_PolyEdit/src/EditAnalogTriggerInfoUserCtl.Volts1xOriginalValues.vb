' Saves and puts back the editable 1x-voltage trigger settings. Volts1xStoreOriginalDataValues
' copies fourteen numeric fields from avolts_1x and TempDispatX into slots 0–13 of
' volts1xtemp_value, and copies the current signal record's ident into volts1xtemp_string.
' Volts1xRestoreOriginalDataValues writes each slot back to the field it came from. Store must run
' before Restore, or Restore writes back whatever the buffers already hold. Both methods log
' exceptions to sw with a timestamp and do not rethrow them.
Partial Public Class EditAnalogTriggerInfoUserCtl
    Inherits System.Windows.Forms.UserControl

    Delegate Sub SetSelectedAnalogItemIndexCallBack(ByVal ind As Integer)

    Public Function Volts1xStoreOriginalDataValues()

        Try

            ' Slot numbers here must match the ones the restore method reads.
            volts1xtemp_value(0) = avolts_1x.volts_one.Flt_Code
            volts1xtemp_value(1) = avolts_1x.volts_one.Value.real
            volts1xtemp_value(2) = avolts_1x.volts_one.Value.imag
            volts1xtemp_value(3) = avolts_1x.v1test.dv_factor
            volts1xtemp_value(4) = avolts_1x.v1test.deadvolts
            volts1xtemp_value(5) = avolts_1x.v1test.dv_accum11
            volts1xtemp_value(6) = avolts_1x.v1test.dv_accum12
            volts1xtemp_value(7) = avolts_1x.v1test.Vact.Fbase
            volts1xtemp_value(8) = avolts_1x.v1test.Vact.Fcount
            volts1xtemp_value(9) = avolts_1x.v1test.low_volt
            volts1xtemp_value(10) = avolts_1x.v1test.low_count.Fbase
            volts1xtemp_value(11) = avolts_1x.v1test.low_count.Fcount
            volts1xtemp_value(12) = avolts_1x.v1test.hi_volt
            volts1xtemp_value(13) = TempDispatX.OpLim0

            'Store MNEMONIC and LIMITS from EDIT of TRANSMISSION format.
            If Not dataDescriptor.sigrec Is Nothing Then
                ' New String makes a separate copy of the characters. When sigrec is Nothing, the
                ' previous volts1xtemp_string is kept.
                volts1xtemp_string = New String(dataDescriptor.sigrec(sig_index).ident)
            End If ' dataDescriptor.sigrec Is Nothing 


        Catch ex As Exception
            ' If a step fails, the slots before it already hold new values and the later slots
            ' keep older ones.
            sw.WriteLine(Now.ToString + " Volts1xStoreOriginalDataValues   exception: " + ex.Message)
        End Try

    End Function

    Public Function Volts1xRestoreOriginalDataValues()

        Try

            ' Each slot goes back to its source field. For example, slot 13 returns to
            ' TempDispatX.OpLim0.
            avolts_1x.volts_one.Flt_Code = volts1xtemp_value(0)
            avolts_1x.volts_one.Value.real = volts1xtemp_value(1)
            avolts_1x.volts_one.Value.imag = volts1xtemp_value(2)
            avolts_1x.v1test.dv_factor = volts1xtemp_value(3)
            avolts_1x.v1test.deadvolts = volts1xtemp_value(4)
            avolts_1x.v1test.dv_accum11 = volts1xtemp_value(5)
            avolts_1x.v1test.dv_accum12 = volts1xtemp_value(6)
            avolts_1x.v1test.Vact.Fbase = volts1xtemp_value(7)
            avolts_1x.v1test.Vact.Fcount = volts1xtemp_value(8)
            avolts_1x.v1test.low_volt = volts1xtemp_value(9)
            avolts_1x.v1test.low_count.Fbase = volts1xtemp_value(10)
            avolts_1x.v1test.low_count.Fcount = volts1xtemp_value(11)
            avolts_1x.v1test.hi_volt = volts1xtemp_value(12)
            TempDispatX.OpLim0 = volts1xtemp_value(13)

            'Restore MNEMONIC and LIMITS from EDIT of TRANSMISSION format.
            If Not dataDescriptor.sigrec Is Nothing Then
                ' Uses the value of sig_index at restore time, so it must still point to the
                ' record that was saved.
                dataDescriptor.sigrec(sig_index).ident = volts1xtemp_string
            End If  'sigrec 

        Catch ex As Exception
            sw.WriteLine(Now.ToString + " Volts1xRestoreOriginalDataValues   exception: " + ex.Message)
        End Try

    End Function

End Class
