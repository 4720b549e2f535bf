/*
 * Handles the S14F9/S14F10 pair like S14F11/F12, but the primary is a three-element list that also
 * carries an object type string between the specifier and the attributes, and the reply writes the
 * object specifier before the attributes. The reply encoder accepts a null object or error list by
 * writing an empty specifier and a zero-length error list. Both decoders walk the items in order,
 * with D_GetITEM_LX checking list sizes, and reset the output object when any step fails.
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
	public class class_S14F9
	{
		private static Int32 BUFF_SIZE=8192;
		/// <summary>
		/// objspec_flag is -1 while decoding and becomes 1 once the specifier is read, and
		/// objtype_flag is set after the type string. Any failure clears info and returns -1, and
		/// success returns 0 whatever positive counts the item readers returned.
		/// </summary>
		public static Int32 DecodeS14F9(ref DSHMSG smsg, ref TCJ_INFO info)
		{
			if(info==null)
				info=new TCJ_INFO();
			else
				info.clear();

			IntPtr buff=DSH_Malloc.AllocMem(BUFF_SIZE, 9451);
			Int32 retc=0;
			Int32 result=0;

//== (14, 9) <L [3]
//		[1] "Object Specifier"	< Param type>
//		[2] "Object Type"		< Param type>
//		[3] "Set of Attributes"	< Param type (Obj type) >
			D_InitItemGet(ref smsg);
			while(true)
			{
				info.objspec_flag=-1;
				retc=D_GetITEM_LX(ref smsg, 3);		if(retc<0) break;
				retc=D_GetITEM_A(ref smsg, ref info.objspec);		if(retc<0) break;
				info.objspec_flag=1;

				retc=D_GetITEM_A(ref smsg, ref info.objtype);		if(retc<0) break;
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
		/// Layout: L[3] {objspec, attributes, L[2] {objack U1, L[n] of L[2] {U1 code, ASCII
		/// text}}}. Unlike the S14F12 encoder, each error is wrapped in its own two-element list,
		/// which DecodeS14F10 expects.
		/// </summary>
		public static Int32 EncodeS14F10(ref DSHMSG smsg, TOBJ_S14_ERR_INFO erS14info)
		{
			TCJ_INFO cjinfo=erS14info.cj_info;
			TERR_INFO_LIST erinfo=erS14info.err_list;
			Int32 retc=0;
			Int32 ERR_COUNT=0;

			while(true)
			{
				HSMS_LIB.setup_DSHMSG(ref smsg, 14, 10, 0,BUFF_SIZE);
				retc=D_PutITEM_L(ref smsg, 3);
				// With no object, an empty ASCII specifier still fills the first slot of the
				// three-element outer list.
				if(cjinfo==null)
				{
					retc=D_PutITEM_A(ref smsg, "");
				}
				else
				{
					retc=D_PutITEM_A(ref smsg, cjinfo.objspec);
				}
				if(retc<0) break;

				retc=class_OBJ_lib.EncodeObjAttr(ref smsg, cjinfo);		if(retc<0) break;

				retc=D_PutITEM_L(ref smsg, 2);
				retc=D_PutItem(ref smsg, HSMS.ICODE_U1, ref erS14info.objack, 1);		if(retc<0) break;
				// A null error list is sent as a zero-length list, so the reply ends with objack
				// followed by L[0].
				if(erinfo==null)
					ERR_COUNT=0;
				else
					ERR_COUNT=erinfo.err_count;
				retc=D_PutITEM_L(ref smsg,ERR_COUNT);

				for(Int32 i=0;i<ERR_COUNT;i++)
				{
					retc=D_PutITEM_L(ref smsg, 2);		if(retc<0) break;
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


		public static Int32 EncodeS14F9(ref DSHMSG smsg, TCJ_INFO info)
		{
			Int32 retc=0;

			HSMS_LIB.setup_DSHMSG(ref smsg, 14, 9, 1, BUFF_SIZE);

			while(true)
			{
				retc=D_PutITEM_L(ref smsg, 3);		if(retc<0) break;
				retc=D_PutITEM_A(ref smsg, info.objspec);		if(retc<0) break;
				// Marks the caller's object as having a specifier, a change the caller can see
				// after the call.
				info.objspec_flag=1;
				retc=D_PutITEM_A(ref smsg, info.objtype);		if(retc<0) break;
				retc=class_OBJ_lib.EncodeObjAttr(ref smsg, info);
				break;
			}
			if(retc<0)
			{
				DSH_Malloc.FreeMemory(smsg.buffer);
				return -1;
			}
			else
				return 0;
		}
		public static Int32 DecodeS14F10(ref DSHMSG smsg, ref TOBJ_S14_ERR_INFO erS14info)
		{
			Int32 retc=0;

			erS14info.clear();
			erS14info.cj_info=new TCJ_INFO();

			D_InitItemGet(ref smsg);
			while(true)
			{
				// The specifier is read here before DecodeObject parses the attributes, mirroring
				// how EncodeS14F10 writes objspec ahead of EncodeObjAttr.
				retc=D_GetITEM_LX(ref smsg, 3);		if(retc<0) break;
				retc=D_GetITEM_A(ref smsg, ref erS14info.cj_info.objspec);		if(retc<0) break;
				retc=class_OBJ_lib.DecodeObject(ref smsg, ref erS14info.cj_info);		if(retc<0) break;

				retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;
				retc=D_GetItem(ref smsg, HSMS.ICODE_U1, ref erS14info.objack, 1);		if(retc<0) break;
				retc=D_GetITEM_L(ref smsg);		if(retc<0) break;
				Int32 count=retc;
				erS14info.err_list=new TERR_INFO_LIST();
				erS14info.err_list.err_count=count;
				erS14info.err_list.err_list=new TERR_INFO[retc];

				for(Int32 i=0;i<count;i++)
				{
					erS14info.err_list.err_list[i]=new TERR_INFO();
					// Each error must arrive as a two-element list; any other size makes
					// D_GetITEM_LX fail and the whole reply is cleared.
					retc=D_GetITEM_LX(ref smsg, 2);		if(retc<0) break;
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
