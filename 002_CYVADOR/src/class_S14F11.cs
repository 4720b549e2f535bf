/*
 * Decodes and encodes the S14F11/S14F12 pair: a two-element message carrying an object specifier
 * and a set of attributes, and a reply carrying the object's attributes, an acknowledge code and
 * an error list. Attribute bodies are handed to class_OBJ_lib.DecodeObject and EncodeObjAttr. Each
 * method runs its steps in a single-pass while loop, so the first negative return breaks out to
 * shared cleanup, which clears the decoded object or releases the message and returns -1.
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
	public class class_S14F11
	{
		private static Int32 BUFF_SIZE=8192;
		/// <summary>
		/// info is created when null and otherwise cleared. objspec_flag stays -1 until the
		/// specifier is read, and on failure info is cleared again. objtype_flag is set to 1 even
		/// though this message carries no separate object type string.
		/// </summary>
		public static Int32 DecodeS14F11(ref DSHMSG smsg, ref TCJ_INFO info)
		{
			if(info==null)
				info=new TCJ_INFO();
			else
				info.clear();

			IntPtr buff=DSH_Malloc.AllocMem(BUFF_SIZE, 9070);
			Int32 retc=0;
			Int32 result=0;

//== (14, 11) <L [2]
//		[1] "Object Specifier"	< Param type>
//		[2] "Set of Attributes"	< Param type (Obj type) >

			D_InitItemGet(ref smsg);
			while(true)
			{
				info.objspec_flag=-1;
				retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;
				retc=D_GetITEM_A(ref smsg, ref info.objspec);		if(retc<0) break;
				info.objspec_flag=1;

				info.objtype_flag=1;
				retc=class_OBJ_lib.DecodeObject(ref smsg, ref info);
				break;
			}
			DSH_Malloc.FreeMemory(buff);

			if(retc<0)
			{
				info.clear();
				result=-1;
			}
			return result;
		}
		/// <summary>
		/// Builds L[2] {object attributes, L[2] {objack as U1, L[err_count] of code/text items}},
		/// where each error is written as a U1 code followed by ASCII text with no per-error list,
		/// the same shape DecodeS14F12 reads. The message is set up with flag 0, as the reply
		/// encoders here do, whereas the primary encoders pass 1.
		/// </summary>
		public static Int32 EncodeS14F12(ref DSHMSG smsg, TOBJ_S14_ERR_INFO erS14info)
		{
			TCJ_INFO cjinfo=erS14info.cj_info;
			TERR_INFO_LIST erinfo=erS14info.err_list;
			Int32 retc=0;

			while(true)
			{
				HSMS_LIB.setup_DSHMSG(ref smsg, 14, 12, 0,BUFF_SIZE);

				retc=D_PutITEM_L(ref smsg, 2);		if(retc<0) break;

				retc=class_OBJ_lib.EncodeObjAttr(ref smsg, cjinfo);		if(retc<0) break;

				retc=D_PutITEM_L(ref smsg, 2);
				retc=D_PutItem(ref smsg, HSMS.ICODE_U1, ref erS14info.objack, 1);		if(retc<0) break;
				retc=D_PutITEM_L(ref smsg,erS14info.err_count);
				for(Int32 i=0;i<erS14info.err_count;i++)
				{
					retc=D_PutItem(ref smsg, HSMS.ICODE_U1, ref erinfo.err_list[i].errcode, 1);		if(retc<0) break;
					retc=D_PutITEM_A(ref smsg, erinfo.err_list[i].errtext);		if(retc<0) break;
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


		public static Int32 EncodeS14F11(ref DSHMSG smsg, TCJ_INFO info)
		{
			Int32 retc=0;

			HSMS_LIB.setup_DSHMSG(ref smsg, 14, 11, 1, BUFF_SIZE);

			while(true)
			{
				retc=D_PutITEM_L(ref smsg, 2);		if(retc<0) break;
				retc=D_PutITEM_A(ref smsg, info.objspec);		if(retc<0) break;
				retc=class_OBJ_lib.EncodeObjAttr(ref smsg, info);
				break;
			}
			// On failure the buffer is released directly with DSH_Malloc.FreeMemory instead of
			// free_DSHMSG.
			if(retc<0)
			{
				DSH_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			else
				return 0;
		}
		public static Int32 DecodeS14F12(ref DSHMSG smsg, ref TOBJ_S14_ERR_INFO erS14info)
		{
			Int32 retc=0;

			erS14info.clear();
			erS14info.cj_info=new TCJ_INFO();

			D_InitItemGet(ref smsg);
			while(true)
			{
				retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;
				retc=class_OBJ_lib.DecodeObject(ref smsg, ref erS14info.cj_info);		if(retc<0) break;

				retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;
				retc=D_GetItem(ref smsg, HSMS.ICODE_U1, ref erS14info.objack, 1);		if(retc<0) break;
				// The list length returned here sizes the error array, so a count of 0 leaves an
				// empty array.
				retc=D_GetITEM_L(ref smsg);		if(retc<0) break;
				Int32 count=retc;
				erS14info.err_list=new TERR_INFO_LIST();
				erS14info.err_list.err_count=count;
				erS14info.err_list.err_list=new TERR_INFO[retc];

				// A failed read breaks only this loop, but retc stays negative, so the check after
				// the block still clears erS14info.
				for(Int32 i=0;i<count;i++)
				{
					erS14info.err_list.err_list[i]=new TERR_INFO();
					retc=D_GetItem(ref smsg, HSMS.ICODE_U1, ref erS14info.err_list.err_list[i].errcode, 1);		if(retc<0) break;
					retc=D_GetITEM_A(ref smsg, ref erS14info.err_list.err_list[i].errtext);		if(retc<0) break;
				}
				break;
			}
			if(retc<0)
			{
				erS14info.clear();
				return -1;
			}
			return 0;
		}


	}
}
