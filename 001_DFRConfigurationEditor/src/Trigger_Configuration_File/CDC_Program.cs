/*
 * Wraps a TCF_Program holding a continuous data collection program and translates between its raw
 * segment words and editable lists. The rate-taking constructor reinterprets the dseg bytes as
 * cdc_dseg_t and reads xseg as (action, data_ptr) pairs into an input list and an output list. It
 * then matches each output action's consumed address against the input data pointers to build
 * CDC_Calc entries. An xseg address is its word index plus 1536. WriteDispatchListsToXSEG rebuilds
 * xseg from the lists and dispatch_data, and Export fills the binary TCF slot and writes cdc_dseg
 * back into dseg.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace Trigger_Configuration_File
{
    class CDC_Program
    {
        public TCF_Program tcf_prog;

        public cdc_dseg_t cdc_dseg;

        private ushort input_rate;

        private ushort output_rate;

        public List<cdc_action_t> dispatch_in = new List<cdc_action_t>();

        public List<cdc_action_t> dispatch_out = new List<cdc_action_t>();
        
        /// <summary>
        /// Argument structs indexed in parallel with dispatch_out. The constructors leave it empty,
        /// so it must be filled before WriteDispatchListsToXSEG casts its entries.
        /// </summary>
        public List<object> dispatch_data = new List<object>();

        public List<CDC_Calc> calculations { get; set; } = new List<CDC_Calc>();

        public bool valid { get; }
        public int index => tcf_prog.index;

        /// <summary>
        /// This is a ref return, so every assignment through program lands in tcf_prog.program
        /// itself.
        /// </summary>
        private ref program_t program => ref tcf_prog.program;

        public byte[] uart_program => tcf_prog.dcm_program;
        
        public int baud_rate => GetBaudRate();

        private int GetBaudRate()
        {
            // The low three bits of byte 3 pick the rate: code 2 gives 115200, code 4 gives 57600,
            // and codes 0, 3, 5, 6 and 7 give 0.
            int[] baud_rates = new int[] { 0, 230400, 115200, 0, 57600, 0, 0, 0 };
            return baud_rates[uart_program[3] & 0x07];
        }

        public short time_spacing => cdc_dseg.TIME_SPACING; // for irigb
        public short time_shift => cdc_dseg.TIME_SHIFT;     // for irigb
        /// <summary>
        /// Zero-based position of the first TC Digits entry, or -1 when there is none.
        /// </summary>
        public int irigb_offset => dispatch_in.FindIndex(x => x.action == 64453); // for irigb (TC Digits)
        /// <summary>
        /// For example, a time_shift of 3 gives 0x1000.
        /// </summary>
        public int irigb_mask => (0x8000 >> time_shift);    // for irigb

        public short uFreq => cdc_dseg.uFreq; 
        public short uPower => cdc_dseg.uPower;
        public short uDirect => cdc_dseg.uDirect;

        public ushort frequency_shift => cdc_dseg.FREQSHIFT;
        /// <summary>
        /// Stored scales are offset by 2, so a POWERSCALE of 3 reads as 5.
        /// </summary>
        public ushort power_scale => (ushort)( 2 + cdc_dseg.POWERSCALE );
        public ushort frequency_scale => (ushort)( 2 + cdc_dseg.FREQSCALE);
        public ushort freq_holdoff => cdc_dseg.FREQ_HOLD_OFF;
        public short adc_offset => cdc_dseg.ADC_OFFSET;
        
        public double direct_current_tc => Extenders.ToTC(uDirect, input_rate);
        public double power_tc => 1000.0 * Extenders.ToTC(uPower, output_rate);
        public double frequency_tc => Extenders.ToTC(uFreq, output_rate);
        /// <summary>
        /// For example, a freq_holdoff of 9 at an output_rate of 60 gives 10 / 60, about 0.167.
        /// </summary>
        public double frequency_hold_off => ( 1 + freq_holdoff ) / (double)output_rate;

        /// <summary>
        /// Builds an empty program with a default cdc_dseg and no dispatch entries; both rates stay
        /// 0, and those rates are the divisors in the time-constant properties.
        /// </summary>
        public CDC_Program( TCF_Program tcf_program )
        {
            tcf_prog = tcf_program;
            tcf_prog.program.pseg_select = 128;
            cdc_dseg = new cdc_dseg_t();
            valid = true;
        }

        public CDC_Program( TCF_Program tcf_program, ushort scf_output_rate, ushort ccf_output_rate )
        {
            tcf_prog = tcf_program;
            input_rate = scf_output_rate;
            output_rate = ccf_output_rate;

            valid = true;

            // Copies dseg into unmanaged memory and reads it back as cdc_dseg_t, so the same bytes
            // are seen with the CDC field layout.
            int nb = Marshal.SizeOf<dseg_t>();
            IntPtr p = Marshal.AllocHGlobal( nb );
            Marshal.StructureToPtr( tcf_prog.program.dseg, p, true );
            cdc_dseg = Marshal.PtrToStructure<cdc_dseg_t>( p );
            Marshal.FreeHGlobal( p );

            int ndx;
            cdc_action_t action;

            // An address below 1536 leaves both lists empty and the program valid.
            int disp_start = tcf_prog.program.gseg.disp_start - 1536;
            if( disp_start < 0 ) return;

            // dispatch in
            // -----------
            ndx = 0;
            // Reads pairs from word 0 and keeps the End of List pair itself. Reading also stops at
            // disp_start, and an unknown code marks the program invalid without stopping the loop.
            do {
                action = new cdc_action_t{
                        action = program.xseg[ndx++],
                        data_ptr = program.xseg[ndx++]
                    };
                dispatch_in.Add( action );
                // collection_order_index is the count after Add, so it is the 1-based position of
                // this entry.
                if( action.action == 64453 )    // TC Digits
                    calculations.Add( new CDC_Calc{ collection_order_index = dispatch_in.Count(), action = 64453 } );
                if( !CDC_Actions.action_table.ContainsKey( action.action ) )
                    valid = false;
            } while( action.action != 64385 && ndx < disp_start );    // End of List
            // ndx only takes even values, so it passes disp_start only when disp_start is odd.
            // With disp_start 9, the last pair read spans words 8 and 9, which crosses into the
            // output list.
            if( ndx > disp_start )  valid = false;

            // accounting of what goes out before dispatch_out loop
            // ----------------------------------------------------
            ndx = disp_start;
            // The output list ends after its Send Time pair, or at word 512, the point
            // WriteDispatchListsToXSEG also fills to.
            do {
                action = new cdc_action_t{
                        action = program.xseg[ndx++],
                        data_ptr = program.xseg[ndx++]
                    };
                dispatch_out.Add( action );
            } while( action.action != 64004 && ndx < 512 );    // Send Time
            // Rejects a list whose last pair ends past word 510, including one whose final pair is
            // Send Time.
            if( ndx > 510 ) valid = false;

            // Any complaint by now is cause to blow it off.
            // ---------------------------------------------
            if( !valid )
            {
                // The dispatch lists stay as read; only derived calculations, such as a TC Digits
                // entry already added, are dropped.
                calculations.Clear();
                return;
            }

            // add in any calculations
            // -----------------------
            foreach(var ct in dispatch_out)
            {
                // yseg is the address an output action consumes; leaving it at 0 adds no
                // calculation.
                int yseg = 0;
                int xseg;
                object extras = null;

                switch( ct.action )
                {
                    case 64044:    // Send Digital
                    case 64065:    // Send Rounded
                    case 64074:    // Send Squared Rounded
                    case 64084:    // Send Two Words
                        // For these actions the data pointer is itself the consumed address.
                        yseg = ct.data_ptr;
                        break;
                    case 64115:    // Frequency
                        // data_ptr addresses a 4-word argument block whose first word is both the
                        // consumed address and aData; the post-increments walk the block in field
                        // order.
                        xseg = ct.data_ptr - 1536;
                        yseg = program.xseg[xseg];
                        extras = new cdc_freq_t
                        {
                            aData = program.xseg[xseg++],
                            atXfreq = program.xseg[xseg++],
                            dead_band = program.xseg[xseg++],
                            holdoff = program.xseg[xseg]
                        };
                        break;

                    case 64204:    // Powers
                        // Same scheme with a 5-word block.
                        xseg = ct.data_ptr - 1536;
                        yseg = program.xseg[xseg];
                        extras = new cdc_power_t
                        {
                            dsp_atI = program.xseg[xseg++],
                            dsp_atV = program.xseg[xseg++],
                            cosine = program.xseg[xseg++],
                            sine = program.xseg[xseg++],
                            dsp_atXpower = program.xseg[xseg]
                        };
                        break;

                    case 64071:    // Pos Send Squared
                    case 64081:    // Positive Send
                        xseg = ct.data_ptr - 1536;
                        yseg = program.xseg[xseg];
                        extras = new cdc_sPositive_t
                        {
                            dsp_aRawData = program.xseg[xseg++],
                            PPhasor = program.xseg[xseg++]
                        };
                        break;

                    case 64092:    // Frequency Squared 3
                    case 64094:    // Frequency Squared
                    case 64102:    // Frequency 3
                    case 64106:    // Frequency Send 3
                    case 64108:    // Frequency Send
                    case 64172:    // Powers 33
                    case 64175:    // Powers 3
                    case 64179:    // Power Squared 33
                    case 64182:    // Power Squared 3
                    case 64184:    // Power Squared
                    case 64192:    // Power Send 33
                    case 64195:    // Power Send 3
                    case 64197:    // Power Send
                        // Only the block's first word is used, so arguments stays null for these.
                        yseg = program.xseg[ct.data_ptr - 1536];
                        break;

                    case 64004:    // Send Time
                    case 64365:    // Intake
                        break;

                    default:
                        // Output codes are checked only here, so any code not listed above, even
                        // one in action_table such as Start, throws instead of setting valid to
                        // false.
                        throw new Exception( "CDC_Program() found an undefined data-out dispatch action." );
                }
                
                if( yseg > 0 )
                {
                    // Shifts the address back before comparing it. For example, with yseg 2000 and
                    // NO_TO_XFER 15 the search is for 1984; match is the 1-based position of the
                    // first input entry with that pointer, or 0 when there is none.
                    yseg -= cdc_dseg.NO_TO_XFER + 1;
                    int match = 1 + dispatch_in.FindIndex( x => x.data_ptr == yseg );
                    if( match > 0 ) // add only if there was a match
                        calculations.Add( new CDC_Calc{ collection_order_index = match, action = ct.action, arguments = extras } );
                }
            }
        }
        
        /* Export() 
           Copy the CDC program to the TCF binary program area stolen from the SCF program */
        public void Export( TCF_File tcf, byte nChannelsUsed )
        {
            tcf.tcf_binary.program[index].prog_type = ProgType.CONTINUOUS;
            tcf.tcf_binary.program[index].boards = tcf.boards;
            tcf.tcf_binary.program[index].prefault = tcf.tcf_binary.program[0].prefault;    // Same as program 0.
            tcf.tcf_binary.program[index].postfault = tcf.tcf_binary.program[0].postfault;
            tcf.tcf_binary.program[index].minfault = tcf.tcf_binary.program[0].minfault;
            tcf.tcf_binary.program[index].maxfault = tcf.tcf_binary.program[0].maxfault;
            tcf.tcf_binary.program[index].cminus1 = tcf.tcf_binary.program[0].cminus1;
            tcf.tcf_binary.program[index].pseg_select = 128;
            // command programs 
            Array.Copy( tcf_prog.program.dcm_prog, tcf.tcf_binary.program[index].dcm_prog, tcf_prog.program.dcm_prog.Length );
            tcf.tcf_binary.program[index].dcm_prog[3] = uart_program[3];    // copy port info
            tcf.tcf_binary.program[index].slowdown = nChannelsUsed;

            // the dseg headers are the same lengths for the two structures, but not the same order.

            int nb = Marshal.SizeOf<cdc_dseg_t>();
            IntPtr p = Marshal.AllocHGlobal( nb );
            // This reverses the constructor's reinterpretation, turning the edited CDC fields back
            // into the dseg_t byte layout.
            Marshal.StructureToPtr( cdc_dseg, p, false );
            tcf_prog.program.dseg = Marshal.PtrToStructure<dseg_t>( p );
            Marshal.FreeHGlobal( p );
        }

        /// <summary>
        /// Rebuilds xseg in this order: input pairs from word 0, then an argument block for each
        /// output action that carries one, then the output pairs, then zeros up to word 512.
        /// Entries of the block types handled below need a matching struct at the same index in
        /// dispatch_data, or the cast throws.
        /// </summary>
        public void WriteDispatchListsToXSEG()
        {
            int ndx = 0;
            foreach( var i in dispatch_in )
            {
                program.xseg[ndx++] = i.action;
                program.xseg[ndx++] = i.data_ptr;
            }

            for( int i = 0; i < dispatch_out.Count(); ++i )
            {
                var t = dispatch_out[i];
                switch( t.action )
                {
                    case 64115:    // Frequency
                        // A block starting at word 20 gets the address 1556.
                        t.data_ptr = (ushort)( 1536 + ndx );
                        cdc_freq_t f = (cdc_freq_t)dispatch_data[i];
                        program.xseg[ndx++] = f.aData;
                        program.xseg[ndx++] = f.atXfreq;
                        program.xseg[ndx++] = f.dead_band;
                        program.xseg[ndx++] = f.holdoff;
                        break;

                    case 64204:    // Powers
                        t.data_ptr = (ushort)( 1536 + ndx );
                        cdc_power_t p = (cdc_power_t)dispatch_data[i];
                        program.xseg[ndx++] = p.dsp_atI;
                        program.xseg[ndx++] = p.dsp_atV;
                        program.xseg[ndx++] = p.cosine;
                        program.xseg[ndx++] = p.sine;
                        program.xseg[ndx++] = p.dsp_atXpower;
                        break;

                    case 64071:    // Pos Send Squared
                    case 64081:    // Positive Send
                        t.data_ptr = (ushort)( 1536 + ndx );
                        cdc_sPositive_t s = (cdc_sPositive_t)dispatch_data[i];
                        program.xseg[ndx++] = s.dsp_aRawData;
                        program.xseg[ndx++] = s.PPhasor;
                        break;

                    case 64102:    // Frequency 3
                        t.data_ptr = (ushort)( 1536 + ndx );
                        cdc_freq3_t qf = (cdc_freq3_t)dispatch_data[i];
                        program.xseg[ndx++] = qf.dsp_aRawData;
                        program.xseg[ndx++] = qf.freq.aData;
                        program.xseg[ndx++] = qf.freq.atXfreq;
                        program.xseg[ndx++] = qf.freq.dead_band;
                        program.xseg[ndx++] = qf.freq.holdoff;
                        break;

                    case 64172:    // Powers 33
                        t.data_ptr = (ushort)( 1536 + ndx );
                        cdc_power33_t qp = (cdc_power33_t)dispatch_data[i];
                        program.xseg[ndx++] = qp.dsp_aVolts3.dsp_aRawData;
                        program.xseg[ndx++] = qp.dsp_aVolts3.PPhasor;
                        program.xseg[ndx++] = qp.power3.dsp_aRawData;
                        program.xseg[ndx++] = qp.power3.power.dsp_atI;
                        program.xseg[ndx++] = qp.power3.power.dsp_atV;
                        program.xseg[ndx++] = qp.power3.power.cosine;
                        program.xseg[ndx++] = qp.power3.power.sine;
                        program.xseg[ndx++] = qp.power3.power.dsp_atXpower;
                        break;
                }
                // Storing t back keeps the relocated data_ptr in the list, while other actions
                // keep the pointer they had.
                dispatch_out[i] = t;
            }

            program.gseg.dispatch = 64008; // Start
            // The constructor subtracts 1536 from this address to find the output list again.
            program.gseg.disp_start = (ushort)( 1536 + ndx );
            foreach( var o in dispatch_out )
            {
                program.xseg[ndx++] = o.action;
                program.xseg[ndx++] = o.data_ptr;
            }
            // make up a "return" to the start address using the last entry's slot
            program.xseg[ndx - 1] = program.gseg.disp_start;

            while( ndx < 512 )
            {
                program.xseg[ndx++] = 0;
            }

        }

        /// <summary>
        /// collection_order_index is the 1-based position of the matched input entry, and arguments
        /// holds the parsed block or null.
        /// </summary>
        public class CDC_Calc
        {
            public int collection_order_index;
            public ushort action;
            public object arguments;
        }
    }

}
