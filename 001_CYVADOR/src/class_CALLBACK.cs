/*
 * Declares the delegate signatures that handlers must match, all as nested types of one class. A
 * few are generic ones for message polling, limit events, message processing, acknowledgements and
 * sends. The rest give one or two per reply, grouped under the stream-and-function names in their
 * identifiers. Most reply signatures come in pairs that differ only in the last parameter: a uint
 * upara in the plain form and an IntPtr save_ptr in the _ptr form, so a caller can pass back
 * either a 32-bit value or a pointer-sized one. Every signature except the two event handlers
 * returns int, every reply signature starts with int end_status, and the class holds no state.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Only a container: the delegates are reached as nested types, for example
    /// class_CALLBACK.callback_S1F12, and an instance of the class carries nothing beyond that.
    /// </summary>
    public class class_CALLBACK
    {
        public class_CALLBACK() { }
        /// <summary>
        /// Takes a transaction id as uint and the message by ref, so an assignment to smsg inside
        /// the handler reaches the caller's variable; the id comes first here, while call_msg_proc
        /// puts it after the message and types it int.
        /// </summary>
        public delegate void DshMsgPollEventHandler(uint trid, ref DSHMSG smsg);
        /// <summary>
        /// Void event signature carrying a vid, its value as a string and an int direction; nothing
        /// in this file gives direction a fixed set of values.
        /// </summary>
        public delegate void LimitEventHandler(uint vid, string value, int direction);
        /// <summary>
        /// Returns int and takes the message by ref before an int trid, the reverse order of
        /// DshMsgPollEventHandler, so a method written for one of them cannot be bound to the
        /// other.
        /// </summary>
        public delegate int call_msg_proc(ref DSHMSG smsg, int trid);
        //   + added for dotNET 2009.12.19
        public delegate int CallbackDefault(int end_status, uint upara);

        // General
        public delegate int callback_ack(int end_status, int ack, uint upara);
        /// <summary>
        /// Pointer-sized counterpart of callback_ack: the same end_status and ack, with an IntPtr
        /// save_ptr where the plain form has uint upara.
        /// </summary>
        public delegate int callback_ack_ptr(int end_status, int ack, IntPtr save_ptr);
        /// <summary>
        /// callback_disable and callback_enable have the same shape as CallbackDefault, end_status
        /// then a uint, yet as distinct delegate types none of them can be assigned to another
        /// without wrapping.
        /// </summary>
        public delegate int callback_disable(int end_status, uint upara);
        public delegate int callback_enable(int end_status, uint upara);
        /// <summary>
        /// The sent message by ref, its transaction id as int and a status int stat, with no user
        /// value.
        /// </summary>
        public delegate int callback_rsp_end(ref DSHMSG smsg, int trid, int stat);
        /// <summary>
        /// callback_send and callback_send_request carry the same three values in different orders,
        /// the message first here and end_status first in callback_send_request, so a handler must
        /// match the exact order of the delegate it is bound to.
        /// </summary>
        public delegate int callback_send(ref DSHMSG rmsg, int end_status, uint upara);
        /// <summary>
        /// callback_send_req and callback_send_x have the same shape, a TMSG_MGR_INFO by ref then
        /// end_status, and unlike the other send forms carry no upara or save_ptr.
        /// </summary>
        public delegate int callback_send_req(ref TMSG_MGR_INFO mgr_info, int end_status);
        public delegate int callback_send_request(int end_status, ref DSHMSG rmsg, uint upara);
        public delegate int callback_send_request_ptr(int end_status, ref DSHMSG rmsg, IntPtr save_ptr);
        /// <summary>
        /// The message by ref and end_status, with only the IntPtr form of user data; no uint
        /// variant is declared.
        /// </summary>
        public delegate int callback_send_rsp(ref DSHMSG smsg, int end_status, IntPtr save_ptr);
        public delegate int callback_send_x(ref TMSG_MGR_INFO mgr_indo, int end_status);


        // S1Fx
        public delegate int callback_S1F12(int end_status, TSV_NAME_LIST list, uint upara);
        public delegate int callback_S1F12_ptr(int end_status, TSV_NAME_LIST list, IntPtr save_ptr);
        public delegate int callback_S1F14(int end_status, TV_VALUE_LIST list, uint upara);
        public delegate int callback_S1F14_ptr(int end_status, TV_VALUE_LIST list, IntPtr save_ptr);

        /// <summary>
        /// The S1F16 and S1F18 pairs carry only an int ack besides end_status, the same shape as
        /// callback_ack, but they remain separate types.
        /// </summary>
        public delegate int callback_S1F16(int end_status, int ack, uint upara);
        public delegate int callback_S1F16_ptr(int end_status, int ack, IntPtr save_ptr);

        public delegate int callback_S1F18(int end_status, int ack, uint upara);
        public delegate int callback_S1F18_ptr(int end_status, int ack, IntPtr save_ptr);
        /// <summary>
        /// S1F4 takes the same TV_VALUE_LIST payload as S1F14 and S2F14.
        /// </summary>
        public delegate int callback_S1F4(int end_status, TV_VALUE_LIST list, uint upara);
        public delegate int callback_S1F4_ptr(int end_status, TV_VALUE_LIST list, IntPtr save_ptr);



        // S2Fx
        public delegate int callback_S2F14(int end_status, TV_VALUE_LIST list, uint upara);
        public delegate int callback_S2F14_ptr(int end_status, TV_VALUE_LIST list, IntPtr save_ptr);


        public delegate int callback_S2F16(int end_status, int ack, uint upara);
        public delegate int callback_S2F16_ptr(int end_status, int ack, IntPtr save_ptr);

        /// <summary>
        /// The S2F18 pair is the only one whose payload is a string, time_data.
        /// </summary>
        public delegate int callback_S2F18(int end_status, string time_data, uint upara);
        public delegate int callback_S2F18_ptr(int end_status, string time_data, IntPtr save_ptr);
        public delegate int callback_S2F24(int end_status, int ack, uint upara);
        public delegate int callback_S2F24_ptr(int end_status, int ack, IntPtr save_ptr);
        /// <summary>
        /// S2F30 delivers a TEC_NAME_LIST, where S1F12 uses TSV_NAME_LIST.
        /// </summary>
        public delegate int callback_S2F30(int end_status, TEC_NAME_LIST list, uint upara);
        public delegate int callback_S2F30_ptr(int end_status, TEC_NAME_LIST list, IntPtr save_ptr);
        public delegate int callback_S2F32(int end_status, int ack, uint upara);
        public delegate int callback_S2F32_ptr(int end_status, int ack, IntPtr save_ptr);

        public delegate int callback_S2F34(int end_status, int ack, uint upara);
        public delegate int callback_S2F34_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S2F36(int end_status, int ack, uint upara);
        public delegate int callback_S2F36_ptr(int end_status, int ack, IntPtr save_ptr);

        public delegate int callback_S2F38(int end_status, int ack, uint upara);
        public delegate int callback_S2F38_ptr(int end_status, int ack, IntPtr save_ptr);

        /// <summary>
        /// S2F42 and S2F50 both deliver a TRCMD_ERR_INFO, so one handler body can serve both if
        /// wrapped in each delegate type.
        /// </summary>
        public delegate int callback_S2F42(int end_status, TRCMD_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S2F42_ptr(int end_status, TRCMD_ERR_INFO rsp_info, IntPtr save_ptr);
        public delegate int callback_S2F44(int end_status, TSPOOL_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S2F44_ptr(int end_status, TSPOOL_ERR_INFO rsp_info, IntPtr save_ptr);

        /// <summary>
        /// S2F46 delivers an error list and S2F48 a response list; the two use different list types
        /// although both type names start with TLIMIT.
        /// </summary>
        public delegate int callback_S2F46(int end_status, TLIMIT_ERR_LIST rsp_info, uint upara);
        public delegate int callback_S2F46_ptr(int end_status, TLIMIT_ERR_LIST rsp_info, IntPtr save_ptr);
        public delegate int callback_S2F48(int end_status, TLIMIT_RSP_LIST rsp_info, uint upara);
        public delegate int callback_S2F48_ptr(int end_status, TLIMIT_RSP_LIST rsp_info, IntPtr save_ptr);
        public delegate int callback_S2F50(int end_status, TRCMD_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S2F50_ptr(int end_status, TRCMD_ERR_INFO rsp_info, IntPtr save_ptr);




        // S3Fx
        public delegate int callback_S3F18(int end_status, TCACT_ERR_INFO erinfo, uint upara);
        /// <summary>
        /// The S3 replies 18, 24 and 26 share TCACT_ERR_INFO, while S3F28 uses TACCESS_ERR_INFO.
        /// </summary>
        public delegate int callback_S3F18_ptr(int end_status, TCACT_ERR_INFO erinfo, IntPtr save_ptr);
        public delegate int callback_S3F24(int end_status, TCACT_ERR_INFO erinfo, uint upara);
        public delegate int callback_S3F24_ptr(int end_status, TCACT_ERR_INFO erinfo, IntPtr save_ptr);

        public delegate int callback_S3F26(int end_status, TCACT_ERR_INFO erinfo, uint upara);
        public delegate int callback_S3F26_ptr(int end_status, TCACT_ERR_INFO erinfo, IntPtr save_ptr);
        public delegate int callback_S3F28(int end_status, TACCESS_ERR_INFO erinfo, uint upara);
        public delegate int callback_S3F28_ptr(int end_status, TACCESS_ERR_INFO erinfo, IntPtr save_ptr);



        // S5Fx
        public delegate int callback_S5F2(int end_status, uint alid, uint upara);
        /// <summary>
        /// The plain S5F2 form passes a uint alid where this _ptr form passes an int ack, so
        /// handlers for the two differ in their second argument, not only in the last one.
        /// </summary>
        public delegate int callback_S5F2_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S5F4(int end_status, int ack, uint upara);
        public delegate int callback_S5F4_ptr(int end_status, int ack, IntPtr save_ptr);

        public delegate int callback_S5F6(int end_status, TAL_S5F6_LIST list, uint upara);
        public delegate int callback_S5F6_ptr(int end_status, TAL_S5F6_LIST list, IntPtr save_ptr);

        // S6Fx
        public delegate int callback_S6F12(int end_status, int ack, uint ceid, uint upara);
        /// <summary>
        /// S6F12 is the only pair carrying two values besides end_status: an int ack and a uint
        /// ceid, both ahead of the user value.
        /// </summary>
        public delegate int callback_S6F12_ptr(int end_status, int ack, uint ceid, IntPtr save_ptr);

        /// <summary>
        /// S6F16 and S6F20 pass content objects, TCE_CONTENT and TRP_CONTENT, rather than an ack.
        /// </summary>
        public delegate int callback_S6F16(int end_status, TCE_CONTENT t_info, uint upara);
        public delegate int callback_S6F16_ptr(int end_status, TCE_CONTENT t_info, IntPtr save_ptr);

        public delegate int callback_S6F2(int end_status, int ack, uint upara);
        public delegate int callback_S6F2_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S6F20(int end_status, TRP_CONTENT t_info, uint upara);
        public delegate int callback_S6F20_ptr(int end_status, TRP_CONTENT t_info, IntPtr save_ptr);
        public delegate int callback_S6F24(int end_status, int ack, uint upara);
        public delegate int callback_S6F24_ptr(int end_status, int ack, IntPtr save_ptr);

        // S7Fx
        public delegate int callback_S7F18(int end_status, int ack, uint upara);
        public delegate int callback_S7F18_ptr(int end_status, int ack, IntPtr save_ptr);

        /// <summary>
        /// S7F2 reports an int ppgnt in the position other replies give to ack.
        /// </summary>
        public delegate int callback_S7F2(int end_status, int ppgnt, uint upara);
        public delegate int callback_S7F2_ptr(int end_status, int ppgnt, IntPtr save_ptr);
        public delegate int callback_S7F20(int end_status, TPPID_LIST list, uint upara);
        public delegate int callback_S7F20_ptr(int end_status, TPPID_LIST list, IntPtr save_ptr);

        public delegate int callback_S7F24(int end_status, int ack, uint upara);
        public delegate int callback_S7F24_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S7F26(int end_status, TFPP_INFO info, uint upara);
        public delegate int callback_S7F26_ptr(int end_status, TFPP_INFO info, IntPtr save_ptr);

        /// <summary>
        /// The second parameter of S7F28 is named dummy, which keeps the common three-parameter
        /// shape.
        /// </summary>
        public delegate int callback_S7F28(int end_status, int dummy, uint upara);
        public delegate int callback_S7F28_ptr(int end_status, int dummy, IntPtr save_ptr);

        public delegate int callback_S7F30(int end_status, int ack, uint upara);
        public delegate int callback_S7F30_ptr(int end_status, int ack, IntPtr save_ptr);

        public delegate int callback_S7F4(int end_status, int ack, uint upara);
        public delegate int callback_S7F4_ptr(int end_status, int ack, IntPtr save_ptr);
        /// <summary>
        /// S7F6 delivers a TPP_INFO, S7F26 a TFPP_INFO and S7F20 a TPPID_LIST.
        /// </summary>
        public delegate int callback_S7F6(int end_status, TPP_INFO info, uint upara);
        public delegate int callback_S7F6_ptr(int end_status, TPP_INFO info, IntPtr save_ptr);

        // S10Fx
        public delegate int callback_S10F2(int end_status, int ack, uint upara);
        public delegate int callback_S10F2_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S10F4(int end_status, int ack, uint upara);
        public delegate int callback_S10F4_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S10F6(int end_status, int ack, uint upara);
        public delegate int callback_S10F6_ptr(int end_status, int ack, IntPtr save_ptr);

        // S14Fx
        public delegate int callback_S14F10(int end_status, TOBJ_S14_ERR_INFO erS14info, uint upara);
        /// <summary>
        /// S14F10 and S14F12 share TOBJ_S14_ERR_INFO.
        /// </summary>
        public delegate int callback_S14F10_ptr(int end_status, TOBJ_S14_ERR_INFO erS14info, IntPtr save_ptr);

        public delegate int callback_S14F12(int end_status, TOBJ_S14_ERR_INFO erS14info, uint upara);
        public delegate int callback_S14F12_ptr(int end_status, TOBJ_S14_ERR_INFO erS14info, IntPtr save_ptr);

        // S15Fx
        public delegate int callback_S15F10(int end_status, TRCP_S15F10_INFO    rsp_info, uint upara);
        /// <summary>
        /// Among the S15 replies, 4, 6 and 14 share TRCP_ERR_INFO, while 8, 10 and 18 each have
        /// their own info type.
        /// </summary>
        public delegate int callback_S15F10_ptr(int end_status, TRCP_S15F10_INFO rsp_info, IntPtr save_ptr);

        public delegate int callback_S15F14(int end_status, TRCP_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S15F14_ptr(int end_status, TRCP_ERR_INFO rsp_info, IntPtr save_ptr);

        public delegate int callback_S15F18(int end_status, TRCP_S15F18_INFO rsp_info, uint upara);
        public delegate int callback_S15F18_ptr(int end_status, TRCP_S15F18_INFO rsp_info, IntPtr save_ptr);

        public delegate int callback_S15F4(int end_status, TRCP_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S15F4_ptr(int end_status, TRCP_ERR_INFO rsp_info, IntPtr save_ptr);

        public delegate int callback_S15F6(int end_status, TRCP_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S15F6_ptr(int end_status, TRCP_ERR_INFO rsp_info, IntPtr save_ptr);

        public delegate int callback_S15F8(int end_status, TRCP_S15F8_INFO rsp_info, uint upara);
        public delegate int callback_S15F8_ptr(int end_status, TRCP_S15F8_INFO rsp_info, IntPtr save_ptr);


        // S16Fx

        public delegate int callback_S16F6(int end_status, TPRJ_ERR_INFO info, uint upara);
        public delegate int callback_S16F6_ptr(int end_status, TPRJ_ERR_INFO info, IntPtr save_ptr);


        public delegate int callback_S16F12(int end_status, TPRJ_ERR_INFO info, uint upara);
        public delegate int callback_S16F12_ptr(int end_status, TPRJ_ERR_INFO info, IntPtr save_ptr);
        public delegate int callback_S16F16(int end_status, TMPRJ_ERR_INFO info, uint upara);
        public delegate int callback_S16F16_ptr(int end_status, TMPRJ_ERR_INFO info, IntPtr save_ptr);

        public delegate int callback_S16F18(int end_status, TMPRJ_ERR_INFO info, uint upara);
        public delegate int callback_S16F18_ptr(int end_status, TMPRJ_ERR_INFO info, IntPtr save_ptr);
        public delegate int callback_S16F20(int end_status, TPRJ_STATE_LIST list, uint upara);
        public delegate int callback_S16F20_ptr(int end_status, TPRJ_STATE_LIST list, IntPtr save_ptr);
        /// <summary>
        /// S16F22 passes a plain int prj_space instead of a structure.
        /// </summary>
        public delegate int callback_S16F22(int end_status, int prj_space, uint upara);
        public delegate int callback_S16F22_ptr(int end_status, int prj_space, IntPtr save_ptr);
        /// <summary>
        /// S16F6 and S16F12 share TPRJ_ERR_INFO, S16F16 and S16F18 share TMPRJ_ERR_INFO, and S16F28
        /// takes a TCJ_CMD_ERR_INFO.
        /// </summary>
        public delegate int callback_S16F28(int end_status, TCJ_CMD_ERR_INFO info, uint upara);
        public delegate int callback_S16F28_ptr(int end_status, TCJ_CMD_ERR_INFO info, IntPtr save_ptr);
    }

}
