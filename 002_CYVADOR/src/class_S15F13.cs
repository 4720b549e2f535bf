/*
 * Encodes and decodes the S15F13/S15F14 pair for recipe data. The primary sends a data ID, an edit
 * flag, a recipe ID, a list of typed parameter attributes and the recipe body, and the reply
 * returns an acknowledge code with an error list. Attribute values have no fixed type, so the
 * encoder writes each one with the format and size stored in its TRCP_ATTR, and the decoder
 * records the format it finds before reading the value. The data ID and error-code item formats
 * both come from HSMS_LIB, so the encoder and decoder use the same format for each.
 */
using System;
using HSMS;
using static HSMS.HSMS;
using TSSEL_LIB;
using static TSSEL_LIB.HSMS_STREAM_DEF;
using static TSSEL_LIB.DSH_MEM;
using static TSSEL_LIB.generic_function;
using static TSSEL_LIB.ITEM_TYPE;
using static TSSEL_LIB.DSH_SECSII_FORMAT;

namespace CYVADOR
{
	public class class_S15F13
	{
		private static Int32 BUFF_SIZE=8192;
		public class_S15F13()
		{
		}
//== (15, 13) <L[5] =
//		[1] "Data ID"	<dataid fmt>
//		[2] "Allow Edit"	<Boolean>
//		[3] "Recipe ID"     <Param type:obj id fmt>
//		[4] "Parameter List"	<L [n]
//			[1] "Parameter Attribute ID"	<obj id fmt>
//			[2] "Parameter Attribute Value"	<dependent(attribute type)
//		[5] "Recipe Body"	<Param type:dependent>
//		>
		public static Int32 EncodeS15F13(ref DSHMSG smsg, TRCP_INFO info, bool updt_flag)
		{
			// A data ID for stream 15 is fetched from HSMS_LIB, handed to setup_DSHMSG_dataid by
			// ref, and then written as the first list item in HSMS_LIB's data-ID format.
			UInt32 dataid=HSMS_LIB.get_dataid(15);
			Int32 retc=0;
			HSMS_LIB.setup_DSHMSG_dataid(ref smsg, 15, 13, 1,
				BUFF_SIZE, ref dataid);

			// Every put result is OR-ed into retc. A negative result sets the sign bit, which no
			// later OR can clear, so a single check at the end catches a failure at any step.
			retc|=D_PutITEM_L(ref smsg, 5);
			retc |= D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);
			retc |= D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref updt_flag, 1);
			retc|=D_PutITEM_A(ref smsg, info.rcpid);
			retc|=D_PutITEM_L(ref smsg, info.para_count);
			for(Int32 i=0;i<info.para_count;i++)
			{
				retc|=D_PutITEM_L(ref smsg, 2);
				retc|=D_PutITEM_A(ref smsg, info.attr_list[i].attrid);
				// The value is written with the attribute's own format code and asize, the same
				// pair DecodeS15F13 stores for it.
				retc|=D_PutItem(ref smsg, info.attr_list[i].format,
							info.attr_list[i].attrdata, info.attr_list[i].asize);
			}
			retc|=D_PutITEM_A(ref smsg, info.rcpbody);
			if(retc<0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
			}
			return retc;
		}
		public static Int32 DecodeS15F13(ref DSHMSG smsg, ref TRCP_INFO info, ref Boolean updt_flag)
		{
			Int32 retc=0;
			Int32 count=0;
			UInt32 dataid=0;
			IntPtr tmp;
			// tmp is a scratch buffer of BUFF_SIZE bytes that receives each attribute value before
			// it is copied into a typed field. It is freed once after the loop, on both the
			// success and failure paths.
			tmp=DSH_Malloc.AllocMem(BUFF_SIZE,9110);
			// An existing info is not cleared, so on failure it keeps whatever fields were read
			// before the failing item.
			if(info==null)
			{
				info=new TRCP_INFO();
			}

			D_InitItemGet(ref smsg);
			while(true)
			{
				retc=D_GetITEM_LX(ref smsg, 5);		if(retc<0) break;
				// The data ID is read only to move past it; its value is not returned.
				retc=D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref dataid, 1);		if(retc<0) break;
				retc=D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref updt_flag, 1);		if(retc<0) break;
				retc=D_GetITEM_A(ref smsg, ref info.rcpid);		if(retc<0) break;
				count=retc=D_GetITEM_L(ref smsg);		if(retc<0) break;
				info.para_count=count;
				info.attr_list=new TRCP_ATTR[count];

				for(Int32 key=0;key<count;key++)
				{
					retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;
					info.attr_list[key]=new TRCP_ATTR();
					retc=D_GetITEM_A(ref smsg, ref info.attr_list[key].attrid);		if(retc<0) break;
					// smsg.next gives the format of the item about to be read, so the value can be
					// fetched without knowing its type in advance. The format is stored so the
					// encoder can write the value back the same way.
					info.attr_list[key].format=smsg.next;
					retc=D_GetItem(ref smsg, smsg.next, tmp, BUFF_SIZE);		if(retc<0) break;

					info.attr_list[key].asize=retc;
					// The return of D_GetItem is used as the length for CopyPtrToFormatData and is
					// also kept in asize.
					if(class_data_lib.CopyPtrToFormatData(ref info.attr_list[key].attrdata,
						tmp,info.attr_list[key].format, retc)<0)
					{
						retc=-1;
						break;
					}
				}
				if(retc<0) break;
				retc=D_GetITEM_A(ref smsg, ref info.rcpbody);
				break;
			}
			DSH_Malloc.FreeMemory(tmp);

			// Positive counts from the last item read are folded to 0, so callers see 0 for
			// success and a negative value for failure.
			if(retc>0) retc=0;
			return retc;
		}
//== (15, 14) <L [2] =
//		[1] "Grant"	<b1 or b4>
//		[2] "Error list"	<L [n]
//			1. "Error Code"	<u45>
//			2. "Error Text"	<Param type>
//		>
		public static Int32 EncodeS15F14(ref DSHMSG smsg, TRCP_ERR_INFO rsp_info)
		{
			Int32 retc=0;

			while(true)
			{
				HSMS_LIB.setup_DSHMSG(ref smsg, 15, 14, 0,BUFF_SIZE);
				retc=D_PutITEM_L(ref smsg, 2);		if(retc<0) break;
				retc=D_PutItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.rmack, 1);		if(retc<0) break;
				retc=D_PutITEM_L(ref smsg, rsp_info.err_count);		if(retc<0) break;

				for(Int32 i=0;i<rsp_info.err_count;i++)
				{
					retc=D_PutITEM_L(ref smsg, 2);		if(retc<0) break;
					retc=D_PutItem(ref smsg, HSMS_LIB.get_errcode_format(),
						ref rsp_info.err_list[i].errcode, 1);		if(retc<0) break;
					retc=D_PutITEM_A(ref smsg, rsp_info.err_list[i].errtext);		if(retc<0) break;
				}
				break;
			}
			if(retc<0)
			{
				HSMS_LIB.free_DSHMSG(ref smsg);
				return -1;
			}
			else
				return 0;
		}
		public static Int32 DecodeS15F14(ref DSHMSG smsg, ref TRCP_ERR_INFO rsp_info)
		{
			Int32 retc=0;

			if(rsp_info==null)
			{
				rsp_info=new TRCP_ERR_INFO();
			}

			D_InitItemGet(ref smsg);
			while(true)
			{
				D_InitItemGet(ref smsg);
				retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;

				retc=D_GetItem(ref smsg, HSMS.ICODE_U1, ref rsp_info.rmack, 1);		if(retc<0) break;
				retc=D_GetITEM_L(ref smsg);		if(retc<0) break;
				// err_list is allocated only when the count is positive, so with zero errors it
				// keeps its previous value, which for a newly created object is null.
				rsp_info.err_count=retc;
				if(retc>0)
				{
					rsp_info.err_list=new TERR_INFO[retc];
					for(Int32 i=0;i<rsp_info.err_count;i++)
					{
						rsp_info.err_list[i]=new TERR_INFO();
						retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;
						retc=D_GetItem(ref smsg,
							HSMS_LIB.get_errcode_format(), ref rsp_info.err_list[i].errcode, 1);		if(retc<0) break;
						retc=D_GetITEM_A(ref smsg, ref rsp_info.err_list[i].errtext);		if(retc<0) break;
					}
				}
				break;
			}
			if(retc<0)
			{
				return -1;
			}
			else
				return 0;
		}
	}
}
