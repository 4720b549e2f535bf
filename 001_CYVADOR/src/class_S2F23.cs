/*
 * Encodes and decodes S2F23 trace setup requests and their S2F24 one-byte acknowledge. A request
 * is a five-item list: trace ID, sampling period as hhmmss or hhmmsscc text, total sample count,
 * report group size and a list of SVIDs. DecodeS2F23 accepts the trace ID, sample count and group
 * size either as ASCII text or as a numeric item. It converts the period to hundredths of a second
 * with dsper_str_to_bin.
 */
using System;

namespace CYVADOR
{
	public class class_S2F23
	{
		static int BUFF_SIZE = 8;
		static int BUFF_SIZE_2 = 4096;


		//데이터 뽑아옴...
		public static int DecodeS2F23(ref DSHMSG smsg, ref TTRACE_INFO info)
		{
			int rc,i;
			int data = 0;

			if (info == null)
			{
				info = new TTRACE_INFO();
			}
			else 
				info.clear();

			IntPtr dp = DSH_Malloc.AllocMem(BUFF_SIZE,
				data_type.NGTV_SXIF_CLEAR_S2F23_DATA);


			HSMS.D_InitItemGet(ref smsg);

			rc = HSMS.D_GetITEM_LX(ref smsg,5);


			if (rc >= 0)
			{
				int format = info.format = smsg.next;

				// A non-ASCII trace ID is read as one integer and stored as its decimal text, so
				// both branches leave info.trid as a string.
				if (format == data_format.ASCII)
				{
					rc = HSMS.D_GetITEM_A(ref smsg, ref info.trid);
				}
				else
				{
					rc = HSMS.D_GetItem(ref smsg,format,ref data ,1);
					if (rc >= 0) info.trid = data.ToString();
				}

				if (rc >= 0)
				{
					rc = HSMS.D_GetITEM_A(ref smsg,ref info.dsper);
				}
			
				if (rc >= 0)
				{
					// A six-character period such as 000105 gets 00 appended for the hundredths,
					// giving 00010500.
					if (info.dsper.Length == 6) info.dsper += ("00");

					class_str.LeftPad(info.dsper,8,("0"));

					info.dsper_time =dsper_str_to_bin(info.dsper);
					// A negative result from dsper_str_to_bin, which comes from null, empty or
					// one-byte text, fails the whole decode.
					if (info.dsper_time < 0) rc = -1;
					else
					{
						bool stop = false;

						format = smsg.next;
						if (format == data_format.ASCII)
						{
							string no;
							no = ("");
							rc = HSMS.D_GetITEM_A(ref smsg,ref no);
							// The stop flag skips the remaining fields only when ASCII
							// sample-count text cannot be read; Convert.ToInt32 throws on
							// non-numeric text rather than returning an error code.
							if (rc < 0) stop = true;
							else info.totsmp = System.Convert.ToInt32(no);
						}
						else
						{
							rc = HSMS.D_GetItem(ref smsg,format,ref info.totsmp,1);
						}

						if (!stop)
						{
							// REPGSZ is read in the same two ways as TOTSMP, and a value of 0 is
							// rejected in both forms.
							format = smsg.next;
				
							if (format == data_format.ASCII)
							{
								string no = ("");
								rc = HSMS.D_GetITEM_A(ref smsg,ref no);
								if (rc >= 0)
								{
									info.repgsz = System.Convert.ToInt32(no);
									if (info.repgsz == 0) rc = -1;
								}
							}
							else
							{
								rc = HSMS.D_GetItem(ref smsg,format,ref info.repgsz,1);
								if (rc >= 0 && info.repgsz == 0) rc = -1;
							}

							if (rc >= 0)
							{
								// An empty SVID list leaves svid_list unset with svid_count 0, and
								// the decode still succeeds.
								rc = HSMS.D_GetITEM_L(ref smsg);
								if (rc >= 0)
								{
									info.svid_count = rc;
									if (rc > 0)
									{
										info.svid_list = new UInt32[info.svid_count];
										for (i=0; i< info.svid_count; i++)
										{
											rc = HSMS.D_GetItem(ref smsg,HSMS_LIB.get_SVID_format(),
												ref info.svid_list[i], 1);
											if (rc < 0) break;
										}
									}

								}
							}
						}
					}
				}
			}

			DSH_Malloc.FreeMemory(dp);

			if (rc < 0) return -1;

			return 0;
		}


		/// <summary>
		/// Converts hhmmsscc text into hundredths of a second. For example, 00010500 gives
		/// (0*60+1)*60+5 = 65 seconds, then 65*100+0 = 6500. Null, empty or one-byte text returns
		/// -1.
		/// </summary>
		public static int dsper_str_to_bin(string dsp_str)
		{
			int rc = 0;
			int total = 0;

			if (dsp_str == null || dsp_str == ("")) return -1;

			string hh,mm,ss,msec;

			int b = class_str.get_str_byte_length(dsp_str);

			if (b < 2) return -1;

			// Shorter text is padded on the left, so 0105 becomes 00000105 and is read as 1 second
			// and 5 hundredths, which is 105.
			dsp_str = dsp_str.PadLeft(8,'0');

			hh = dsp_str.Substring(0,2);
			rc = System.Convert.ToInt32(hh);
			total = rc;

			mm = dsp_str.Substring(2,2);
			rc = System.Convert.ToInt32(mm);
			total = total*60 + rc;

			ss = dsp_str.Substring(4,2);
			rc = System.Convert.ToInt32(ss);
			total = total*60 + rc;

			msec = dsp_str.Substring(6,2);
			rc = System.Convert.ToInt32(msec);
			total = total * 100 + rc;

			return total;
		}

		//사용자가 만듬....S2F24

		public static int EncodeS2F24(ref DSHMSG smsg, int ack)
		{
			HSMS_LIB.setup_DSHMSG(ref smsg,2,24,0,BUFF_SIZE);
			// The acknowledge is sent as one BINARY element taken from the int.
			int rc = HSMS.D_PutItem(ref smsg,data_format.BINARY,ref ack,1);
			return rc;
		}

		//장비측에서 받음...
		public static int EncodeS2F23(ref DSHMSG smsg, TTRACE_INFO info)
		{
			int rc=0,i;

			HSMS_LIB.get_TRID_format();
			int totsmp_f = HSMS_LIB.get_TOTSMP_format();
			int repgsz_f = HSMS_LIB.get_REPGSZ_format();
			int svid_f   = HSMS_LIB.get_SVID_format();

			// Unlike the decoder, this encoder writes the trace ID and period as ASCII in every
			// case, while the sample count and group size follow the configured TOTSMP and REPGSZ
			// formats.
			HSMS_LIB.setup_DSHMSG(ref smsg,2,23,1,BUFF_SIZE_2);

			rc = HSMS.D_PutITEM_L(ref smsg,5);
			if (rc >= 0)
			{
				rc = HSMS.D_PutITEM_A(ref smsg,info.trid);
				if (rc >= 0)
				{
					rc = HSMS.D_PutITEM_A(ref smsg, info.dsper);
					if (rc >= 0)
					{

						if (totsmp_f == data_format.ASCII)
						{
							//새로...
							    info.totsmp.ToString();
								rc = HSMS.D_PutITEM_A(ref smsg,info.totsmp.ToString());
						}
						else
						{
							rc = HSMS.D_PutItem(ref smsg, totsmp_f,ref info.totsmp, 1);
						}

						if (rc >= 0)
						{
							if (repgsz_f == data_format.ASCII)
							{
								//새로...
									info.repgsz.ToString();
									rc = HSMS.D_PutITEM_A(ref smsg, info.repgsz.ToString());
							}
							else
							{
								rc = HSMS.D_PutItem(ref smsg, repgsz_f, 
									ref info.repgsz, 1);
							}

							if (rc >= 0)
							{
								rc = HSMS.D_PutITEM_L(ref smsg,info.svid_count);
								if (rc >= 0)
								{
									for (i=0; i< info.svid_count; i++)
									{
										rc = HSMS.D_PutItem(ref smsg,svid_f,
											ref info.svid_list[i],1);
										if (rc < 0) break;
									}
								}
							}
						}
					}
				}
			}
			// On any write failure the message buffer is freed and -1 is returned.
			if (rc < 0)
			{
				DSH_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			return 0;
		}


		//사용자 쪽에서 받아옴..
		public static int DecodeS2F24(ref DSHMSG smsg, ref int ack)
		{
			HSMS.D_InitItemGet(ref smsg);

			// Reads a single BINARY element into ack; S2F23_Proc sends 0 on success and 1 on
			// failure.
			int rc = HSMS.D_GetItem(ref smsg,data_format.BINARY,ref ack,1);
		
			if (rc < 0) return -1;
 
			return 0;
		}

	}
}
