/*
 * Converts the SECS-II stream 2 messages S2F15 through S2F42 between DSHMSG buffers and typed list
 * objects. These cover equipment constants, the clock, report definitions, event links and
 * enables, and host commands. Each class holds the encoders and decoders for one primary message
 * and its reply. Encoders call HSMS_LIB.setup_DSHMSG with stream, function, a flag (1 for the odd
 * primaries, 0 for the even replies built here) and a buffer size, then append items with
 * HSMS.D_Put calls. Decoders start with HSMS.D_InitItemGet and read the items back with HSMS.D_Get
 * calls in the same order. Most methods run a single-pass while(true), so any negative item result
 * breaks to one exit.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Handles S2F15 and its S2F16 acknowledge. A TVID_VAL_LIST carries one entry per constant:
    /// ECID, value format, value size and the decoded value.
    /// </summary>
    public class class_S2F15
    {
        /// <summary>
        /// Size of the scratch buffer each decoded EC value is read into, and of the encode buffer
        /// requested from setup_DSHMSG. D_GetItem is given this as the most it may write for one
        /// value.
        /// </summary>
        static int BUFF_SIZE = 8192;
        /// <summary>
        /// decode S2, F15 message - New Equipment Constant Send
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="ec_info"></param>
        /// <returns></returns>
        public static int DecodeS2F15(ref DSHMSG smsg, ref TVID_VAL_LIST ec_info)
        {
            int n;
            int i;

            // A null list is created. An existing one is reused with its count reset, and its list
            // array is replaced once the outer list header has been read.
            if (ec_info == null)
                ec_info = new TVID_VAL_LIST();
            else
                ec_info.count = 0;

            // Native scratch buffer holding one value at a time. It is freed after the loop on
            // success and on failure alike, so no path may return before that point.
            IntPtr tmpp =  DSH_Malloc.AllocMem(BUFF_SIZE, 9170);
            // The ECID wire format is fetched once and used for every ID read below.
            int id_format = HSMS_LIB.get_ECID_format();

            // Called before the first D_Get so that item reading starts at the message body; every
            // decoder in these classes does the same.
            HSMS.D_InitItemGet(ref smsg);

            // Runs once. Each failure breaks out, and the final break ends the single pass, so
            // every path reaches the FreeMemory call.
            while (true)
            {
                // began list
                n = HSMS.D_GetITEM_L(ref smsg);	// []
                if (n < 0)
                {
                    break;
                }
                // The outer list length is the number of ECID/value pairs. For example, a host
                // sending two constants gives count 2 and a two-element array whose entries are
                // filled in order.
                ec_info.count = n;
                ec_info.list = new TVID_VAL[n];

                for (i = 0; i < ec_info.count; i++)
                {
                    // Entries are allocated one at a time, so after a mid-list failure the later
                    // slots are null until clear() runs at the exit.
                    ec_info.list[i] = new TVID_VAL();
                    // Each pair is a two-item list: the ECID, then the value.
                    n = HSMS.D_GetITEM_LX(ref smsg, 2);	// [] <-- cur
                    if (n < 0)
                    {
                        break;
                    }
                    // VID
                    n = HSMS.D_GetItem(ref smsg, id_format, ref ec_info.list[i].id, 1); // <U4>
                    if (n < 0)
                    {
                        break;
                    }
                    // VALUE # get format
                    ec_info.list[i].format = smsg.next;
                    // The value is read in the format peeked from smsg.next just before, so it
                    // keeps whatever format the sender used rather than a fixed one. n becomes its
                    // byte count, with BUFF_SIZE as the limit.
                    n = HSMS.D_GetItem(ref smsg, smsg.next, tmpp, BUFF_SIZE);
                    if (n < 0)
                    {
                        break;
                    }
                    // The size is stored even when it is zero, so an empty value stays in the list
                    // as an entry without a value object.
                    ec_info.list[i].size = n;
                    if (n > 0)
                    { // ec value maybe null
                        // Converts the raw bytes in tmpp into a managed value of the saved format,
                        // using the size just read.
                        ec_info.list[i].value = class_data_lib.PtrToFormatData(tmpp, ec_info.list[i].format, ec_info.list[i].size,5545);
                    }
               
                }//for loop
                // A break inside the for loop only leaves that loop. This check carries the
                // failure out of the while as well.
                if (n < 0)
                {
                    break;
                }

                break;
            }//while(TRUE) # single exit portion

            // Freed before the result test, so the buffer is released whether decoding succeeded
            // or not.
            DSH_Malloc.FreeMemory(tmpp);   // free buffer
            if (n < 0)
            {
                // On failure, partly decoded entries are dropped and -1 is returned, whichever
                // call failed.
                ec_info.clear();  // clear all data in error states
                return -1;
            }
            else
                return 0;
        }


        /// <summary>
        /// Encode S2, F16 message - New Equipment Constant Acknowledge
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="ack"></param>
        /// <returns></returns>
        public static int EncodeS2F16(ref DSHMSG smsg, int ack)
        {
            // Delegates to HSMS_LIB.Encode_ack with stream 2, function 16 and the ack code, and
            // returns its result unchanged.
            int n = HSMS_LIB.Encode_ack(ref smsg, 2, 16, ack);

            return n;
        }


        /// <summary>
        /// encode S2, F15 message - New Equipment Constant Send
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="list"></param>
        /// <returns></returns>
        public static int EncodeS2F15(ref DSHMSG smsg, TVID_VAL_LIST list)
        {
            // Starts at 0, so an empty list, where the loop never runs, reports success.
            int n = 0;
            int id_format = HSMS_LIB.get_ECID_format();

            // Builds a primary S2F15 with an initial BUFF_SIZE buffer. Every Put below appends to
            // this message.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 15, 1, BUFF_SIZE);

            int count = list.count;
            // Outer list header with one entry per constant, the same layout DecodeS2F15 reads.
            HSMS.D_PutITEM_L(ref smsg, count);	// []
            for (int i = 0; i < count; i++)
            {
                // Each constant is wrapped as L[2] holding the ECID and then the value.
                n = HSMS.D_PutITEM_L(ref smsg, 2);  // []
                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_PutItem(ref smsg, id_format, ref list.list[i].id, 1);	// <U4>
                if (n < 0)
                {
                    break;
                }
                // The value goes out in its stored format with its stored size. Entries produced
                // by DecodeS2F15 carry exactly the format and size needed here.
                n = HSMS.D_PutItem(ref smsg, list.list[i].format, list.list[i].value, list.list[i].size);
                if (n < 0)
                {
                    break;
                }
            }

            if (n < 0)
            {
                // On failure the message buffer is released here and -1 is returned, so the caller
                // should neither send nor free it after a -1.
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }

        /// <summary>
        /// decode S2, F16 message - New Equipment Constant Acknowledge
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="ack"></param>
        /// <returns></returns>
        public static int DecodeS2F16(ref DSHMSG smsg, ref int ack)
        {
            // Reads the single acknowledge item through HSMS_LIB.Decode_ack and passes its result
            // back.
            return HSMS_LIB.Decode_ack(ref smsg, ref ack);
        }


    }//end class

    /// <summary>
    /// Builds the S2F17 clock request and the S2F18 clock reply, and reads the time string out of
    /// an S2F18. The shared time_format decides the reply's text.
    /// </summary>
    public class class_S2F17
    {
        /// <summary>
        /// Buffer size requested for the S2F18 reply, which holds only one ASCII time item.
        /// </summary>
        static int BUFF_SIZE = 32;
        // date time format for S2F17 and S2F18 SECS-II transaction
        static string time_format = "yyyyMMddHHmmss";
        /// <summary>
        /// encode s2, f17 message - date time request
        /// </summary>
        /// <param name="smsg"></param>
        /// <returns></returns>
        public static int EncodeS2F17(ref DSHMSG smsg)
        {
            // S2F17 has no body, so the buffer size is 0 and no items are added.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 17, 1, 0);

            return 0;
        }


        /// <summary>
        /// encode s2, f18 message - date time data
        /// </summary>
        /// <param name="smsg"></param>
        /// <returns></returns>
        public static int EncodeS2F18(ref DSHMSG smsg)
        {
            int n;

            // Reply message, so the flag is 0.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 18, 0, BUFF_SIZE);
            // Local time is formatted with time_format. With the default pattern this gives 14
            // digits, year through seconds, with no separators.
            DateTime dt = DateTime.Now;
            string time = dt.ToString(time_format);
            // The whole string becomes one ASCII item, so changing the pattern through
            // SetDateTimeFormat also changes the item's length.
            n = HSMS.D_PutITEM_A(ref smsg, time);// <A>
            if (n < 0)
                return -1;


            return 0;
        }

        /// <summary>
        /// set the date time format used for S2F18
        /// </summary>
        /// <param name="fmt"></param>
        public static void SetDateTimeFormat(string fmt)
        {
            // Changes the pattern for every later EncodeS2F18 call, because the field is static
            // and shared by all callers. No check is made here; the pattern is only applied when
            // DateTime.ToString runs.
            time_format = fmt;
        }

        public static string GetDateTimeFormat()
        {
            return time_format;
        }

        /// <summary>
        /// decode s2, f18 message
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="time_data"></param>
        /// <returns></returns>
        public static int EncodeS2F18(ref DSHMSG smsg, ref string time_data)
        {
            // This overload reads rather than writes. It takes the ASCII item from a received
            // S2F18 into time_data, which is emptied first, and returns D_GetITEM_A's result
            // unchanged.
            int n;

            time_data = "";
            HSMS.D_InitItemGet(ref smsg);
            n = HSMS.D_GetITEM_A(ref smsg, ref time_data); // <A>
            return n;
        }
    } // end class

    /// <summary>
    /// Handles the S2F29 EC name list request and the S2F30 reply. An empty ID list in either
    /// direction stands for every constant known to EngAPI.M_EC.
    /// </summary>
    public class class_S2F29
    {

        /// <summary>
        /// Initial buffer for both the S2F29 and S2F30 encoders.
        /// </summary>
        static int BUFF_SIZE = 16384;  // list count

        /// <summary>
        /// Capacity of the ID array EncodeS2F30 fills when asked for every constant; get_id_list is
        /// given this bound.
        /// </summary>
        static int ID_LIST_SIZE = 4096;// list id list

        /// <summary>
        /// Size of the scratch buffer DecodeS2F30 reads each min, max and nominal value into.
        /// </summary>
        static int DATA_SIZE = 131072; // data value & data name

        /// <summary>
        /// decode s2f29 message-ec namelist request
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="ec_list"></param>
        /// <returns></returns>
        public static int DecodeS2F29(ref DSHMSG smsg, ref TVID_LIST ec_list)
        {
            int n;
            int id_format = HSMS_LIB.get_ECID_format();

            // A null list is created, and an existing one has its count reset before the request
            // is parsed.
            if (ec_list == null)
                ec_list = new TVID_LIST();
            else
                ec_list.count = 0;

            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                n = HSMS.D_GetITEM_L(ref smsg);  // <L>
                if (n < 0)
                {
                    break;
                }

                // The count is the number of ECIDs the host listed.
                ec_list.count = n; //
                // A zero-length list asks for every EC, so the local ID list from EngAPI.M_EC
                // replaces the request. For example, equipment with 40 constants yields count 40
                // and those 40 IDs.
                if (n == 0)
                { // all ec
                    ec_list.count = EngAPI.M_EC.id_count;
                    ec_list.id_list = new uint[ ec_list.count ];
                    // Fills the new array with up to count IDs, using the id_count read just above
                    // to size it.
                    EngAPI.M_EC.get_id_list(ec_list.id_list, ec_list.count);
                    break;
                }

                // if id count == 0, then return all by count=0, count < 0 invalid  
                ec_list.id_list = new uint[n];

                // Each ID is read in the ECID format. A failure stops the loop with id_list only
                // partly filled.
                for (int i = 0; i < ec_list.count; i++)
                {
                    n = HSMS.D_GetItem(ref smsg, id_format, ref ec_list.id_list[i], 1);    // 0 ^ <u4>
                    if (n < 0)
                    {
                        break;
                    }
                }

                if (n < 0)
                {
                    break;
                }

                break;     // end while(TRUE)
            }

            // Any negative item result becomes -1, and the list is left as far as decoding got.
            if (n < 0)
            {
                return -1;
            }
            else
                return 0;
        }

        /// <summary>
        /// encode s2f30 message - ec namelist reply
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="list"></param>
        /// <returns></returns>
        public static int EncodeS2F30(ref DSHMSG smsg, TVID_LIST list)
        {
            int i;
            int n;

            // An empty request expands to every known EC, capped at ID_LIST_SIZE IDs, and count
            // takes the number get_id_list reports. TVID_LIST is a class (DecodeS2F29 tests it for
            // null), so this rewrites the caller's list object.
            if (list.count == 0)
            {
                list.id_list = new uint[ID_LIST_SIZE];
                list.count = EngAPI.M_EC.get_id_list(list.id_list, ID_LIST_SIZE);
            }

            // Reply message, with flag 0 and a BUFF_SIZE initial buffer.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 30, 0, BUFF_SIZE);

            while (true)
            {
                n = HSMS.D_PutITEM_L(ref smsg, list.count); // <L>
                if (n < 0)
                {
                    break;
                }

                // Each EC becomes L[6]: ECID, name, min, max, nominal and units, in that order,
                // which is the order DecodeS2F30 reads.
                for (i = 0; i < list.count; i++)
                {
                    n = HSMS.D_PutITEM_L(ref smsg, 6);   // []
                    uint id = list.id_list[i];
                    if (n < 0)
                    {
                        break;
                    }
                    // Metadata comes from the local EC table. An ID the table does not know makes
                    // the whole reply fail with -1 rather than being skipped.
                    TV_INFO tv_info = EngAPI.M_EC.get_TV_INFO(id);
                    if (tv_info == null)
                    {
                        n = -1;
                        break;
                    }
                    // The ECID is written from tv_info.vid in the current ECID format.
                    n = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ECID_format(), ref tv_info.vid, 1); // <u4>
                    if (n < 0)
                    {
                        break;
                    }
                    n = HSMS.D_PutITEM_A(ref smsg, tv_info.name); // <A>
                    if (n < 0)
                    {
                        break;
                    }

                    // A zero pointer means no value is stored. The item is still written with its
                    // format and size 0, which keeps the six-item shape. Otherwise asize is passed
                    // as the size to read from the pointer.
                    if (tv_info.min != IntPtr.Zero)
                        n = HSMS.D_PutItem(ref smsg, tv_info.format, tv_info.min, tv_info.asize);
                    else
                        n = HSMS.D_PutItem(ref smsg, tv_info.format, tv_info.min, 0);
                    if (n < 0)
                    {
                        break;
                    }
                    if (tv_info.max != IntPtr.Zero)
                        n = HSMS.D_PutItem(ref smsg, tv_info.format, tv_info.max, tv_info.asize);
                    else
                        n = HSMS.D_PutItem(ref smsg, tv_info.format, tv_info.max, 0);
                    if (n < 0)
                    {
                        break;
                    }

                    // The nominal value follows the same zero-pointer rule as min and max.
                    if (tv_info.nominal != IntPtr.Zero)
                        n = HSMS.D_PutItem(ref smsg, tv_info.format, tv_info.nominal, tv_info.asize);
                    else
                        n = HSMS.D_PutItem(ref smsg, tv_info.format, tv_info.nominal, 0);
                    if (n < 0)
                    {
                        break;
                    }
                    // Units close the six items of the entry.
                    n = HSMS.D_PutITEM_A(ref smsg, tv_info.units); // <A>

                    if (n < 0)
                    {
                        break;
                    }
                }//for (i = 0; i < list.count; i++)

                // A break in the for loop falls through to here, and n still holds the failing
                // result for the test below.
                break;
            }//while(TRUE)

            if (n < 0)
            {
                // On failure the partly built message is released through free_DSHMSG and -1 is
                // returned.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            else
                return 0;

        }//end encode s2f30



        /// <summary>
        /// encode s2f29 message-ec namelist request
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="list"></param>
        /// <returns></returns>
        public static int EncodeS2F29(ref DSHMSG smsg, TVID_LIST list)
        {
            int n;

            // Primary request. The list holds the IDs to query; count 0 sends an empty list, which
            // DecodeS2F29 takes as a request for all.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 29, 1, BUFF_SIZE);

            while (true)
            {
                n = HSMS.D_PutITEM_L(ref smsg, list.count);	// []
                if (n < 0)
                {
                    break;
                }

                for (int i = 0; i < list.count; i++)
                {
                    // IDs are written with get_VID_format, while DecodeS2F29 reads them with
                    // get_ECID_format. A round trip therefore relies on the two returning the same
                    // format.
                    n = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.id_list[i], 1);
                    if (n < 0)
                    {
                        break;
                    }
                }//for (int i = 0; i < list.count; i++)

                if (n < 0)
                {
                    break;
                }

                break;    // end while(TRUE)
            }

            if (n < 0)
            {
                // On failure the message is released through free_DSHMSG before -1 is returned.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            else
                return 0;
        }


        /// <summary>
        /// decode s2f30 message - ec namelist reply
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="list"></param>
        /// <returns></returns>
        public static int DecodeS2F30(ref DSHMSG smsg, ref TEC_NAME_LIST list)
        {
            // Returns 0 on success. Otherwise it returns the negative value that stopped decoding:
            // -1 for checks made here, or whatever the failing HSMS call returned.
            int n = 0;
            int id_format = HSMS_LIB.get_ECID_format();
            // An existing list is cleared before reuse.
            if (list == null)
                list = new TEC_NAME_LIST();
            else
                list.clear();

            HSMS.D_InitItemGet(ref smsg);
            // Scratch buffer for min, max and nominal, reused for each value and freed just before
            // return on every path.
            IntPtr tmpp =  DSH_Malloc.AllocMem(DATA_SIZE, 2501);

            while (true)
            {
                n = HSMS.D_GetITEM_L(ref smsg);
                if (n < 0)
                {
                    break;
                }

                list.count = n; // all ec - n always > 0 
                // One TEC_NAME per EC in the reply.
                list.name_list = new TEC_NAME[n];

                for (int i = 0; i < list.count; i++)
                {
                    list.name_list[i] = new TEC_NAME();
                    // Each entry is read as a list with an expected count of 6.
                    n = HSMS.D_GetITEM_LX(ref smsg, 6);
                    if (n < 0)
                    {
                        break;
                    }
                    // The ECID item's format is peeked and must equal the local ECID format; any
                    // other format fails the decode with -1.
                    if (smsg.next != id_format)
                    {
                        n = -1;
                        break;
                    }
                    n = HSMS.D_GetItem(ref smsg, smsg.next, ref list.name_list[i].ecid, 1);
                    if (n < 0)
                    {
                        break;
                    }
                    // vid
                    TV_INFO tv_info = EngAPI.M_EC.get_TV_INFO(list.name_list[i].ecid);
                    // The value format comes from the local EC table, not from the message, so
                    // min, max and nominal are read in that format. An ECID unknown locally fails
                    // the decode.
                    if (tv_info == null)
                    {
                        n = -1;     // no data id on local host
                        break;
                    }
                    list.name_list[i].format = tv_info.format;

                    // vname
                    n = HSMS.D_GetITEM_A(ref smsg, ref list.name_list[i].name);
                    if (n < 0)
                    {
                        break;
                    }

                    // ecmin
                    n = HSMS.D_GetItem(ref smsg, tv_info.format, tmpp, DATA_SIZE);
                    if (n < 0)
                    {
                        break;
                    }
                    // Min, max and nominal are each read into tmpp and converted to a managed
                    // value of the local format, using the byte count just read.
                    list.name_list[i].ecmin = class_data_lib.PtrToFormatData(tmpp, tv_info.format, n,2502);

                    // ecmax
                    n = HSMS.D_GetItem(ref smsg, tv_info.format, tmpp, DATA_SIZE);
                    if (n < 0)
                    {
                        break;
                    }
                    list.name_list[i].ecmax = class_data_lib.PtrToFormatData(tmpp, tv_info.format, n, 2503);

                    //nominal
                    n = HSMS.D_GetItem(ref smsg, tv_info.format, tmpp, DATA_SIZE);
                    if (n < 0)
                    {
                        break;
                    }
                    list.name_list[i].nominal = class_data_lib.PtrToFormatData(tmpp, tv_info.format, n,2504);
                    // asize records only the nominal's byte count; the sizes of min and max are
                    // not kept.
                    list.name_list[i].asize = n;

                    // unit
                    n = HSMS.D_GetITEM_A(ref smsg, ref list.name_list[i].units);	// <A>
                    if (n < 0)
                    {
                        break;
                    }

                }//for (int i = 0; i < list.count; i++)

                break;    // end while(TRUE)
            }

            // On failure the list is cleared, so callers never see a half-filled reply. On success
            // n is set to 0, because the last read returned a length.
            if (n < 0)
            {
                list.clear();
            }
            else
            {
                n = 0;
            }
            DSH_Malloc.FreeMemory(tmpp);  // free buffer

            return n;
        }

    }//end class


    /// <summary>
    /// Handles the S2F31 date-time set and its S2F32 acknowledge. The time text is passed through
    /// as it is, with no format check.
    /// </summary>
    public class class_S2F31
    {
        /// <summary>
        /// Buffer size for S2F31 and S2F32, each of which carries a single item.
        /// </summary>
        static int BUFF_SIZE = 32;

        public static int DecodeS2F31(ref DSHMSG smsg, ref string date_time)
        {
            int n;

            HSMS.D_InitItemGet(ref smsg);
            // Reads the one ASCII item into date_time; any negative result becomes -1.
            n = HSMS.D_GetITEM_A(ref smsg, ref date_time);  // <A>
            if (n < 0)
                return -1;

            return 0;
        }


        public static int EncodeS2F32(ref DSHMSG smsg, int tiack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 32, 0, BUFF_SIZE);
            // The TIACK value goes out as a single <B> item taken from the int.
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref tiack, 1);	// <B>

            return 0;
        }


        public static int EncodeS2F31(ref DSHMSG smsg, string date_time)
        {
            int n = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 31, 1, BUFF_SIZE);
            // The caller's text goes out unchanged as one ASCII item. On failure the buffer is
            // freed and -1 is returned.
            n = HSMS.D_PutITEM_A(ref smsg, date_time);    // <A>
            if (n < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }


        public static int DecodeS2F32(ref DSHMSG smsg, ref int ack)
        {
            int n;
            HSMS.D_InitItemGet(ref smsg);
            // Reads the single binary ack into ack; any negative result becomes -1.
            n = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);    // <B>
            if (n < 0)
                return -1;

            return 0;
        }

    }//end class
    //------------ S2F33 -----------------------------------------------
    public class class_S2F33
    {
        /// <summary>
        /// Initial buffer requested for S2F33 messages.
        /// </summary>
        static int BUFF_SIZE = 8192;
        /// <summary>
        /// DATAID shared by both methods of this class. DecodeS2F33 stores the received value here,
        /// and EncodeS2F33 overwrites it with HSMS_LIB.get_dataid(2) before sending. It therefore
        /// holds only the last value handled and is never returned to callers.
        /// </summary>
        private static uint dataid = 0;

        ////get the data requires
        public static int DecodeS2F33(ref DSHMSG smsg, ref TRP_LIST list)
        {
            int n;


            // The report list is created or cleared before parsing.
            if (list == null)
                list = new TRP_LIST();
            else
                list.clear();

            HSMS.D_InitItemGet(ref smsg);

            while (true) // single exit portion
            {
                // The body is L[2]: the DATAID, then the list of report definitions.
                n = HSMS.D_GetITEM_LX(ref smsg, 2);  // <L>
                if (n < 0)
                {
                    break;
                }
                // dataid
                n = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);	 // <U>
                if (n < 0)
                {
                    break;
                }
  
                // The outer list holds one L[2] per report, RPID then its VID list. A zero count
                // means no reports and leaves rp_list unset.
                n = HSMS.D_GetITEM_L(ref smsg);  	//  <L>
                if (n < 0)
                {
                    break;
                }
                list.count = n;
                if (n > 0)
                {
                    list.rp_list = new TRP_LINK[n];
                    for (int i = 0; i < list.count; i++)
                    {
                        list.rp_list[i] = new TRP_LINK();
                        // Each report definition is L[2] <RPID> <L VID...>.
                        n = HSMS.D_GetITEM_LX(ref smsg, 2);  // <L[2] RPID <L VID...>>
                        if (n < 0)
                        {
                            break;
                        }
                        n = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(), ref list.rp_list[i].rpid, 1);
                        if (n < 0)
                        {
                            break;
                        }
                        n = HSMS.D_GetITEM_L(ref smsg);
                        if (n < 0)
                        {
                            break;
                        }
                        // A report may list zero VIDs, in which case vid_list stays unset and
                        // count is 0.
                        list.rp_list[i].count = n;	// 0 ^ <u4>
                        if (n > 0)
                        {
                            list.rp_list[i].vid_list = new uint[n];
                            for (int t = 0; t < list.rp_list[i].count; t++)
                            {
                                // VIDs are read in the VID format. For example, RPID 10 with VIDs
                                // 1, 2 and 3 gives rp_list[i].count 3 and vid_list {1,2,3}.
                                n = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.rp_list[i].vid_list[t], 1);	// <u4>
                                if (n < 0)
                                {
                                    break;
                                }
                            }//for (t = 0; t < list.rp_list[i].count; t++)
                        }

                        // Carries a failure from the VID loop out of the report loop.
                        if (n < 0)
                        {
                            break;
                        }
                    }
                }//if(n>0)
                break;
            }//while(TRUE)

            // On failure -1 is returned, and the entries read so far stay in the list.
            if (n < 0)
            {
                return -1;
            }
            else
                return 0;
        }

        /// <summary>
        /// Reply with an 8-byte initial buffer for its one &lt;B&gt; DRACK item.
        /// </summary>
        public static int EncodeS2F34(ref DSHMSG smsg, int drack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 34, 0, 8);
            HSMS.D_PutItem(ref smsg,HSMS.ICODE_B,ref drack,1);	// <B>

            return 0;
        }


        public static int EncodeS2F33(ref DSHMSG smsg, TRP_LIST list)
        {
            int n = 0;
            int rp_format;

            // Primary request that every Put below appends to.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 33, 1, BUFF_SIZE);    // [] at least non zero

            rp_format = HSMS_LIB.get_RPID_format();

            while (true)    // one-pass
            {
                n = HSMS.D_PutITEM_L(ref smsg, 2);  // [] - 2 items only
                if (n < 0)
                {
                    break;
                }
                // A new DATAID is fetched for each request and kept in the shared static field.
                dataid = HSMS_LIB.get_dataid(2);
                n = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);    // <U4>
                if (n < 0)
                {
                    break;
                }
                // One entry per report, each L[2] <RPID> <L VID...>, matching what DecodeS2F33
                // reads.
                n = HSMS.D_PutITEM_L(ref smsg, list.count);    // []
                if (n < 0)
                {
                    break;
                }

                for (int i = 0; i < list.count; i++)
                {     // reportarray
                    n = HSMS.D_PutITEM_L(ref smsg, 2);  // <L[2] RPID <L VID...>>
                    if (n < 0)
                    {
                        break;
                    }
                    n = HSMS.D_PutItem(ref smsg, rp_format, ref list.rp_list[i].rpid, 1);
                    if (n < 0)
                    {
                        break;
                    }
                    // A report with no VIDs is written as an empty list.
                    n = HSMS.D_PutITEM_L(ref smsg, list.rp_list[i].count);
                    if (n < 0)
                    {
                        break;
                    }
                    for (int j = 0; j < list.rp_list[i].count; j++)
                    { // can be empty array
                        n = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_VID_format(), ref list.rp_list[i].vid_list[j], 1);
                        if (n < 0)
                        {
                            break;
                        }
                    }//for (int j = 0; j < list.rp_list[i].count; j++)
                    if (n < 0)
                    {
                        break;
                    }
                }//for (int i = 0; i < list.count; i++)          

                break;
            }//while(TRUE)


            if (n < 0)
            {
                // On failure the buffer is freed and -1 is returned.
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }


        public static int DecodeS2F34(ref DSHMSG smsg, ref int ack)
        {
            int n;

            HSMS.D_InitItemGet(ref smsg);
            // Reads the single binary DRACK into ack; any negative result becomes -1.
            n = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
            if (n < 0)
                return -1;

            return 0;
        }

    }// end class
    //------------ S2F35 -----------------------------------------------
    public class class_S2F35
    {
        static int BUFF_SIZE = 8192;
        /// <summary>
        /// DATAID shared in the same way as in class_S2F33: DecodeS2F35 stores into it and
        /// EncodeS2F35 overwrites it.
        /// </summary>
        static uint dataid = 0;

        public static int DecodeS2F35(ref DSHMSG smsg, ref TCE_LIST list)
        {
            int n;
 

            // The link list is created or cleared before parsing.
            if (list == null)
                list = new TCE_LIST();
            else
                list.clear();

            HSMS.D_InitItemGet(ref smsg);

            while (true) // single exit portion
            {
                // The body is L[2]: the DATAID, then the list of CEID links.
                n = HSMS.D_GetITEM_LX(ref smsg, 2);	// <L>
                if (n < 0)
                {
                    break;
                }
                // dataid
                n = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);	
                if (n < 0)
                {
                    break;
                }

                n = HSMS.D_GetITEM_L(ref smsg);  	//  <L>
                if (n < 0)
                {
                    break;
                }
                list.count = n;

                // Zero links leaves ce_list unset.
                if (n > 0)
                {
                    list.ce_list = new TCE_LINK[list.count];
                    for (int i = 0; i < list.count; i++)
                    {
                        // Each link is L[2] <CEID> <L RPID...>.
                        n = HSMS.D_GetITEM_LX(ref smsg, 2);	//  [] - 2 items
                        if (n < 0)
                        {
                            break;
                        }
                        // Here the entry is created after its list header is read, so a failed
                        // header leaves slot i null.
                        list.ce_list[i] = new TCE_LINK();
                        // ceid
                        n = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref list.ce_list[i].ceid, 1);  // <u4>
                        if (n < 0)
                        {
                            break;
                        }
                        n = HSMS.D_GetITEM_L(ref smsg);   // <L>
                        if (n < 0)
                        {
                            break;
                        }

                        // A CEID with no RPIDs keeps rp_count 0 and no array. For example, CEID
                        // 100 linked to reports 5 and 6 gives rp_count 2 and rp_list {5,6}.
                        list.ce_list[i].rp_count = n;
                        if (n > 0)
                        {
                            list.ce_list[i].rp_list = new uint[n];
                            for (int j = 0; j < list.ce_list[i].rp_count; j++)
                            {
                                n = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_RPID_format(), ref list.ce_list[i].rp_list[j], 1);	 // <u4>
                                if (n < 0)
                                {
                                    break;
                                }
                            }//for (int j = 0; j < list.ce_list[i].rp_count; j++)
                        }
                        if (n < 0)
                        {
                            break;
                        }
                    }//for (int i = 0; i < list.count; i++)
                }//if(n>0)

                break;    // end while(TRUE)
            }

            if (n < 0)
            {
                return -1;
            }
            else
                return 0;
        }

        /// <summary>
        /// Reply carrying LRACK as one &lt;B&gt; item in an 8-byte initial buffer.
        /// </summary>
        public static int EncodeS2F36(ref DSHMSG smsg, int lrack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 36, 0, 8);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref lrack, 1);	// <B>

            return 0;
        }

        public static int EncodeS2F35(ref DSHMSG smsg, TCE_LIST list)
        {
            int n = 0;
            int ce_format;

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 35, 1, BUFF_SIZE);
            ce_format = HSMS_LIB.get_CEID_format();

            while (true) // single exit portion
            {
                n = HSMS.D_PutITEM_L(ref smsg, 2);	// []
                if (n < 0)
                {
                    break;
                }
                // A new DATAID for each request, stored in the shared field.
                dataid = HSMS_LIB.get_dataid(2);
                n = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);	// <U4>
                if (n < 0)
                {
                    break;
                }
                // One entry per link, each L[2] <CEID> <L RPID...>, matching DecodeS2F35.
                n = HSMS.D_PutITEM_L(ref smsg, list.count);	// []
                if (n < 0)
                {
                    break;
                } 
                for (int i = 0; i < list.count; i++)
                {
                     n = HSMS.D_PutITEM_L(ref smsg, 2);  // []
                    if (n < 0)
                    {
                        break;
                    }
                    n = HSMS.D_PutItem(ref smsg, ce_format, ref list.ce_list[i].ceid, 1);  // <u4>
                    if (n < 0)
                    {
                        break;
                    }
                    n = HSMS.D_PutITEM_L(ref smsg, list.ce_list[i].rp_count);  // []
                    if (n < 0)
                    {
                        break;
                    }
                    // A CEID with rp_count 0 is written as an empty list.
                    for (int j = 0; j < list.ce_list[i].rp_count; j++)
                    { // can be empty array
                        n = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_RPID_format(), ref list.ce_list[i].rp_list[j], 1);	// <u4>
                        if (n < 0)
                        {
                            break;
                        }
                    }//for (int j = 0; j < list.ce_list[i].rp_count; j++)
                    if (n < 0)
                    {
                        break;
                    }
                }//for (int i = 0; i < list.count; i++)
                break;    // end while(TRUE)
            }

            if (n < 0)
            {
                // On failure the buffer is freed and -1 is returned.
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }

        public static int DecodeS2F36(ref DSHMSG smsg, ref int ack)
        {
            int n;

            HSMS.D_InitItemGet(ref smsg);
            // Reads the single binary LRACK into ack.
            n = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);		// <B>
            if (n < 0)
                return -1;

            return 0;
        }

    }// end class

    /// <summary>
    /// Handles S2F37 event report enable and disable and its S2F38 ack. TEDER_INFO holds the enable
    /// flag and the CEIDs it applies to.
    /// </summary>
    public class class_S2F37
    {
        static int BUFF_SIZE = 8192;

        ////get the data requires
        public static int DecodeS2F37(ref DSHMSG smsg, ref TEDER_INFO info)
        {
            int n;
            // The boolean is read into a local first and only then copied to info.ceed.
            bool ceed = false;
 
            HSMS.D_InitItemGet(ref smsg);

            while (true) // single exit portion
            {
                // The body is L[2]: the <BOOLEAN> CEED, then the CEID list.
                n = HSMS.D_GetITEM_LX(ref smsg, 2);	// <L>
                if (n < 0)
                {
                    break;
                }
                 n = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref ceed, 1);	// <BOOL>
                if (n < 0)
                {
                    break;
                }
                info.ceed = ceed;
                n = HSMS.D_GetITEM_L(ref smsg); // <L>
                if (n < 0)
                {
                    break;
                }
                // An empty CEID list still gets a zero-length array here, whereas the S2F33 and
                // S2F35 decoders leave theirs unset.
                info.count = n;      	
                if (n >= 0)
                {
                    info.id_list = new uint[n];
                    for (int i = 0; i < info.count; i++)
                    {
                        // CEIDs are read in the CEID format, and a failure stops the loop.
                        n = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_CEID_format(), ref info.id_list[i], 1);    // <U>
                        if (n < 0)
                        {
                            break;
                        }
                    }
                }
                break;    // end while(TRUE)
            }

            if (n < 0)
                return -1;
            else
                return 0;
        }

        public static int EncodeS2F38(ref DSHMSG smsg, int erack)
        {
            // Reply with a 16-byte initial buffer for its one <B> ERACK item.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 38, 0, 16);
            HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref erack, 1);

            return 0;
        }

        public static int EncodeS2F37(ref DSHMSG smsg, TEDER_INFO info)
        {
            int n = 0;
            int format;

            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 37, 1, BUFF_SIZE);    // [] at least non zero

            // The CEID format is fetched once and used for every ID written.
            format = HSMS_LIB.get_CEID_format();
            while (true) // single exit portion
            {
                n = HSMS.D_PutITEM_L(ref smsg, 2);  // []

                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref info.ceed, 1);	// <BOOL>
                if (n < 0)
                {
                    break;
                }

                // A count of 0 writes an empty list.
                n = HSMS.D_PutITEM_L(ref smsg, info.count);	// []
                if (n < 0)
                {
                    break;
                }
                for (int i = 0; i < info.count; i++)
                {
                    n = HSMS.D_PutItem(ref smsg, format, ref info.id_list[i], 1);  // <u4>
                    if (n < 0)
                    {
                        break;
                    }
                }
                break;    // end while(TRUE)
            }

            if (n < 0)
            {
                // On failure the buffer is freed and -1 is returned.
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }

        public static int DecodeS2F38(ref DSHMSG smsg, ref int ack)
        {
            int n;

            HSMS.D_InitItemGet(ref smsg);
            // Reads the single binary ERACK into ack.
            n = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);		// <B>
            if (n < 0)
                return -1;


            return 0;
        }

    }//end class
    //-------------- S2,F41 Host Command ---------------------------------------
    public class class_S2F41
    {
        /// <summary>
        /// Initial buffer for S2F41 and S2F42, and the size of DecodeS2F41's scratch buffer.
        /// D_GetItem is given it as the limit for one simple parameter value.
        /// </summary>
        static int BUFF_SIZE = 8192;

        /// <summary>
        /// decode s2f41 message - host command send
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="info"></param>
        /// <returns></returns>
        public static int DecodeS2F41(ref DSHMSG smsg, ref TRCMD_INFO info)
        {
            int n;
            int t;

            // The command info is created or cleared before parsing.
            if (info == null)
                info = new TRCMD_INFO();
            else
                info.clear();

            // Scratch buffer for simple parameter values and for decode_dataitem, freed on every
            // path before return.
            IntPtr tmpp =  DSH_Malloc.AllocMem(BUFF_SIZE, 9190);

            HSMS.D_InitItemGet(ref smsg);

            while (true) // single exit portion
            {
                // The body is L[2]: RCMD as ASCII, then the parameter list.
                n = HSMS.D_GetITEM_LX(ref smsg, 2);	// <L>
                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_GetITEM_A(ref smsg, ref info.cmd);   	//  <A>
                if (n < 0)
                {
                    break;
                }

                n = HSMS.D_GetITEM_L(ref smsg); 	// <L>
                if (n < 0)
                {
                    break;
                }

                // count may be 0, which gives an empty parameter array.
                info.count = n;
                info.list = new TOBJ_PARA[info.count];
 
                if (n > 0)
                {
                    for (int i = 0; i < info.count; i++)
                    {
                        info.list[i] = new TOBJ_PARA();

                        // Each parameter is L[2] <CPNAME> <CPVAL>.
                        n = HSMS.D_GetITEM_LX(ref smsg, 2);	// [] - 2 items   	<L>
                        if (n < 0)
                        {
                            break;
                        }
                        n = HSMS.D_GetITEM_A(ref smsg, ref info.list[i].name);   	// <A>
                        if (n < 0)
                        {
                            break;
                        }
                             // The upcoming item's format is peeked and stored. A non-zero format
                             // is read as a simple value, and 0 is handled as a nested list.
                             t = smsg.next; // variable length value??
                        info.list[i].val_data.format = t;
                        if (t != 0)
                        {
                            // Simple value: it is read into tmpp, its size is set to the byte
                            // count, and it is converted only when non-empty.
                            n = HSMS.D_GetItem(ref smsg, t, tmpp, BUFF_SIZE);
                            if (n < 0)
                            {
                                break;
                            }
                            info.list[i].val_data.size = n;  // value entries ,,, 
                            if (n > 0)
                            {
                                info.list[i].val_data.value = class_data_lib.PtrToFormatData(tmpp, t, n,5546);
                            }
                        }
                        else
                        { // recursive data list
                            // Nested value: the list header is read, and its item count becomes
                            // size, link_size and link_count.
                            n = HSMS.D_GetITEM_L(ref smsg); // get list 					<L>
                            if (n < 0)
                            {
                                break;
                            }
                            info.list[i].val_data.size = n;  // count of items, while not # bytes
                            if (n > 0)
                            {
                                info.list[i].val_data.link_case = 1;
                                info.list[i].val_data.link_size = n; // length of # bytes
                                info.list[i].val_data.link_count = n; // length of # bytes, while not real data
                                info.list[i].val_data.link_list = new TDATA_ITEM[n];
                                // decode_dataitem reads the n child items into link_list, using
                                // tmpp as its scratch buffer.
                                n = TDATA_ITEM.decode_dataitem(ref smsg, tmpp, BUFF_SIZE, info.list[i].val_data.link_list, n);  // always no error ??
                                if (n < 0)
                                {
                                    break;
                                }
                            }
                        }
                        if (n < 0)
                        {
                            break;
                        }
                    }//for (int i = 0; i < info.count; i++)
                }

                // Any failure clears the whole command and returns the negative result as it is.
                // Otherwise n is reset to 0, since the last read may have left a positive size.
                if (n < 0) // single exit portion
                {
                    info.clear();
                    break;
                }
                n = 0;
                break;
            }

            // Freed on both the success and the failure path.
            DSH_Malloc.FreeMemory(tmpp);
            return n;
        }


        public static int EncodeS2F42(ref DSHMSG smsg, TRCMD_ERR_INFO rsp_info)
        {
            // Reply layout is L[2] <HCACK> <L of L[2] <CPNAME> <CPACK>>, with one inner pair per
            // rejected parameter.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 42, 0, BUFF_SIZE);

            int n;

            while (true)
            {
                n = HSMS.D_PutITEM_L(ref smsg, 2); // 		<L>
                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack, 1);   	// <B>
                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_PutITEM_L(ref smsg, rsp_info.err_count);  		// <L>
                if (n < 0)
                {
                    break;
                }
                // err_count 0 writes an empty list after HCACK.
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    n = HSMS.D_PutITEM_L(ref smsg, 2);	// <L>  // [] - 2 items,name, ack (as DecodeS2F42 reads)
                    if (n < 0)
                    {
                        break;
                    }
                    n = HSMS.D_PutITEM_A(ref smsg, rsp_info.err_list[i].cp_name);   	// <A>
                    if (n < 0)
                    {
                        break;
                    }
                    n = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);   	// 	<B>
                    if (n < 0)
                    {
                        break;
                    }
                }//for (int i = 0; i < rsp_info.err_count; i++)
                break;
            }//while


            if (n < 0)
            {
                // On failure the message is released through free_DSHMSG and -1 is returned.
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            else
                return 0;
        }

        //------------------- encode message ---------------------------
        public static int EncodeS2F41(ref DSHMSG smsg, TRCMD_INFO info)
        {
            int n = 0;
            int format;
            
            // Primary with the same shape DecodeS2F41 reads: L[2] <RCMD> <L of L[2] <CPNAME>
            // <CPVAL>>.
            HSMS_LIB.setup_DSHMSG(ref smsg, 2, 41, 1, BUFF_SIZE);

            while (true)
            {
                n = HSMS.D_PutITEM_L(ref smsg, 2); // 		<L>
                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_PutITEM_A(ref smsg, info.cmd);   	// <A>
                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_PutITEM_L(ref smsg, info.count);  		// <L>
                if (n < 0)
                {
                    break;
                }
                for (int i = 0; i < info.count; i++)
                {
                         n = HSMS.D_PutITEM_L(ref smsg, 2);// <L>  // [] - 2 items,name, value
                    if (n < 0)
                    {
                        break;
                    }
                    n = HSMS.D_PutITEM_A(ref smsg, info.list[i].name);  	// <A>
                    if (n < 0)
                    {
                        break;
                    }
                    // The format picks the encoding. A simple value is written from value and
                    // size, while ICODE_L sends the nested link_list through
                    // encode_link_data_value.
                    format = info.list[i].val_data.format;
                    if (format != HSMS.ICODE_L)
                    {	// simple data type
                        n = HSMS.D_PutItem(ref smsg, format, (info.list[i].val_data.value),
                            (info.list[i].val_data.size));  
                    }
                    else
                    {
                        n = encode_link_data_value(ref smsg, info.list[i].val_data);
                    }
                    if (n < 0)
                    {
                        break;
                    }
                }//for (int i = 0; i < info.count; i++)

                break;
            }//while


            if (n < 0)
            {
                // On failure the buffer is freed and -1 is returned.
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }

        /// <summary>
        /// Writes a TDATA_ITEM list value recursively: an L header with link_count, then each child
        /// either as a simple item or, when its format is ICODE_L, by calling itself. For example,
        /// two children, a U4 and a one-item list holding an ASCII string, emit L[2], &lt;U4&gt;,
        /// L[1], &lt;A&gt;. There is one call level per nested list.
        /// </summary>
        public static int encode_link_data_value(ref DSHMSG smsg, TDATA_ITEM dinfo)
        {
            int n = 0;
            while (true)
            {
                n = HSMS.D_PutITEM_L(ref smsg, dinfo.link_count);  // [] - user defined list count
                if (n < 0)
                {
                    break;
                }
                for (int i = 0; i < dinfo.link_count; i++)
                {
                    if (dinfo.link_list[i].format == HSMS.ICODE_L)
                    {
                        n = encode_link_data_value(ref smsg, dinfo.link_list[i]);
                    }
                    else
                    {
                        n = HSMS.D_PutItem(ref smsg, dinfo.link_list[i].format,
                                     dinfo.link_list[i].value,
                                     dinfo.link_list[i].size);
                    }
                    // A child's failure ends the loop, and any failure returns -1.
                    if (n < 0)
                    {
                        break;
                    }
                }//for (int i = 0; i < dinfo.link_count; i++)
                break;
            }

            if (n < 0)
                return -1;
            else
                return 0;

        }

        //------------------- decode message ---------------------------
        public static int DecodeS2F42(ref DSHMSG smsg, ref TRCMD_ERR_INFO rsp_info)
        {
            int n = 0;
  
            HSMS.D_InitItemGet(ref smsg);
            // The existing response object is cleared before reading, so it must not be null.
            rsp_info.clear();

            while (true)
            {
                n = HSMS.D_GetITEM_LX(ref smsg, 2);	// <L>
                if (n < 0)
                {
                    break;
                }
                n = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.hc_ack, 1);   	// <B>
                if (n < 0)
                {
                    break;
                }
                // The CPACK list length goes into both err_count and n. A zero count gives an
                // empty err_list.
                n = rsp_info.err_count = HSMS.D_GetITEM_L(ref smsg);  		// <L>
                if (n < 0)
                {
                    break;
                }        
                rsp_info.err_list = new TCP_ACK_INFO[n];
                for (int i = 0; i < rsp_info.err_count; i++)
                {
                    rsp_info.err_list[i] = new TCP_ACK_INFO();
                    // Each pair is read as L[2] <CPNAME> <CPACK>, the layout EncodeS2F42 writes.
                    n = HSMS.D_GetITEM_LX(ref smsg, 2);	// <L>  // [] - 2 items,name, value
                    if (n < 0)
                    {
                        break;
                    }
                    ////id
                    n = HSMS.D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].cp_name);   	// <A>
                    if (n < 0)
                    {
                        break;
                    }   
                    n = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref rsp_info.err_list[i].cp_ack, 1);   	// <B>
                    if (n < 0)
                    {
                        break;
                    }
                }//for (int i = 0; i < rsp_info.err_count; i++)

                break;
            }//while

            // Entries read before a failure stay in err_list, and -1 reports the failure.
            if (n < 0)
                return -1;
            else
                return 0;
        }

    }// end class

}
