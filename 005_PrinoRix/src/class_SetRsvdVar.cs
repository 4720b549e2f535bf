/*
 * Registers a fixed table of reserved event IDs (CEID), equipment constants (ECID) and status
 * variables (SVID) with CYVADOR.class_Reserved_V, each at its own slot index. The calls run in a
 * set order, and the first negative result stops the sequence. That result is logged through the
 * form and returned.
 */
namespace PrinoRix
{
    class class_SetRsvdVar
    {
        /// <summary>
        /// Create CEID,SVID,ECID.
        /// </summary>
        public static int set_reserved_variable(formMain fm)
        {
            fm.OutLog(" * set_reserved_variable()");
            int ei = 0;
            int step = 0;
            // The loop body runs at most once and acts as a block that any failed call can leave
            // early with break.
            for (; ; )
            {
                step++;
                // A negative result skips every later registration, and the calls that already ran
                // are not undone here.
                ei = CYVADOR.class_Reserved_V.set_reserved_CEID(0, 2);//2:Equipment In control_State
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_CEID(1, 999);//999:difference amgong control_State
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_CEID(2, 15862);//15862:Resticted Load Port
                if (ei < 0) break;
                step++; 
                // ECID slots 0 to 5 are filled in order, each paired with the ID named in its
                // comment.
                ei = CYVADOR.class_Reserved_V.set_reserved_ECID(0, 1);//1:MDLN
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_ECID(1, 2);//2:SOFTREV
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_ECID(2, 512);//512:LCNOM
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_ECID(3, 513);//513:PTNOM
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_ECID(4, 4);//4:ANIM
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_ECID(5, 7);//7:OBJ
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(0, 8192);//8192:CONTROL_STATE
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(1, 8193);//8193:PREV_CONTROL_STATE
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(2, 8231);//8231:LP_MODE_LP1
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(3, 8233);//8233:LP_ASSOCIATION_LP1
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(4, 8232);//8232:LP_TRANSFER_LP1
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(5, 8240);//8240:CARRIER_TRANSFER_ID_LP1
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(6, 8234);//8234:LP_STATE_LP1
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(7, 8250);//8250:CST_PRESENCE_P1
                if (ei < 0) break;
                step++;
                // Slot 10 is assigned here, ahead of slots 8 and 9, so each slot index follows its
                // own ID rather than the call order.
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(10, 8251);//8251:CST_ID_P1
                if (ei < 0) break;
                step++;
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(8, 8252);//8252:CST_ID_STATUS_P1
                if (ei < 0) break;
                step++;
                // This last result is not tested, so it is returned as it is, negative or not.
                ei = CYVADOR.class_Reserved_V.set_reserved_SVID(9, 8253);//8253:CST_STATE_P1

                // This unconditional break makes sure the body never repeats once every call has
                // run.
                break;
            }
            // The log gives only the final value of ei and not which step failed.
            fm.OutLog(" * set_reserved_variable() end ei=" + ei.ToString());
            return ei;
        }

    }
}
