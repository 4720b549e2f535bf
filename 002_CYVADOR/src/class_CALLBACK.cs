/*
 * Delegate types for the callbacks that report how SECS message exchanges ended. Most reply
 * messages have a pair of types: one takes a uint user value and the _ptr form takes an IntPtr,
 * and in both the caller's value is handed back unchanged. The end status always comes first,
 * except in callback_send_request, where it is followed by the message. The class holds only
 * nested types and no state, so code refers to them as class_CALLBACK.<name>.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Container only: it holds no fields or methods, so creating instances of it serves no
    /// purpose.
    /// </summary>
    public class class_CALLBACK
    {
        #region ***** define default callback *****
        /// <summary>
        /// class_EnableComm.Enable and Disable take this type; there it gets 0 on success and -1
        /// when an S1F13 reply arrives after the enable was cancelled, together with the stored
        /// user value.
        /// </summary>
        public delegate int CallbackDefault(int end_status, uint upara);
        #endregion

        #region ===== callback for void()=====
        /// <summary>
        /// The received message is passed by ref, so the handler works on the caller's variable and
        /// not a copy of the reference or struct.
        /// </summary>
        public delegate int callback_send(ref DSHMSG rmsg, int end_status, uint upara);
        /// <summary>
        /// These two forms report on a message-manager record (TMSG_MGR_INFO, by ref) instead of a
        /// message.
        /// </summary>
        public delegate int callback_send_x(ref TMSG_MGR_INFO mgr_indo, int end_status);
        public delegate int callback_send_req(ref TMSG_MGR_INFO mgr_info, int end_status);

        #endregion

        #region ===== callback for GEM S1F14=====

        /// <summary>
        /// Plain acknowledgement shape: end status plus one int code; many of the reply types below
        /// repeat this signature under their own names.
        /// </summary>
        public delegate int callback_ack(int end_status, int ack, uint upara);
        public delegate int callback_ack_ptr(int end_status, int ack, IntPtr save_ptr);
        /// <summary>
        /// EnableThread registers class_EnableComm.callback_enable with this type for the S1F14
        /// reply; that handler decodes the message only when end_status is 0, and it frees the
        /// message itself.
        /// </summary>
        public delegate int callback_send_rsp(ref DSHMSG smsg, int end_status, IntPtr save_ptr);
        /// <summary>
        /// Carries a trid and a stat next to the message instead of a user value.
        /// </summary>
        public delegate int callback_rsp_end(ref DSHMSG smsg, int trid, int stat);
        public delegate int call_msg_proc(ref DSHMSG smsg, int trid);
        /// <summary>
        /// The parameter order here is end status first, then the message, which is the reverse of
        /// callback_send, so handlers are not interchangeable between the two.
        /// </summary>
        public delegate int callback_send_request(int end_status, ref DSHMSG rmsg, uint upara);
        public delegate int callback_send_request_ptr(int end_status, ref DSHMSG rmsg, IntPtr save_ptr);
        /// <summary>
        /// This type and callback_disable share CallbackDefault's signature but are separate
        /// delegate types, and C# will not convert one to another implicitly;
        /// class_EnableCommunication and DisableCommunication take these.
        /// </summary>
        public delegate int callback_enable(int end_status, uint upara);
        public delegate int callback_disable(int end_status, uint upara);


        #endregion

        #region  ===== define for Origin S1F14 callback ======

        /// <summary>
        /// Gets the reply already decoded into a TV_VALUE_LIST instead of the raw message that
        /// callback_send_rsp receives.
        /// </summary>
        public delegate int callback_S1F14(int end_status, TV_VALUE_LIST list, uint upara);
        public delegate int callback_S1F14_ptr(int end_status, TV_VALUE_LIST list, IntPtr save_ptr);

        #endregion


        #region  ===== define for GEM macro ======
        /// <summary>
        /// Uses the same TV_VALUE_LIST result type as S1F14 and S2F14.
        /// </summary>
        public delegate int callback_S1F4(int end_status, TV_VALUE_LIST list, uint upara);
        public delegate int callback_S1F4_ptr(int end_status, TV_VALUE_LIST list, IntPtr save_ptr);
        #endregion

        #region  ===== define for Status macro ======
        /// <summary>
        /// Result arrives as a TSV_NAME_LIST.
        /// </summary>
        public delegate int callback_S1F12(int end_status, TSV_NAME_LIST list, uint upara);
        public delegate int callback_S1F12_ptr(int end_status, TSV_NAME_LIST list, IntPtr save_ptr);
        #endregion

        #region  ===== define for Recipe macro ======
        /// <summary>
        /// Result arrives as a TEC_NAME_LIST.
        /// </summary>
        public delegate int callback_S2F30(int end_status, TEC_NAME_LIST list, uint upara);
        public delegate int callback_S2F30_ptr(int end_status, TEC_NAME_LIST list, IntPtr save_ptr);
        #endregion

        #region  ===== define for GEM macro ======
        /// <summary>
        /// TV_VALUE_LIST is the type that class_S2F13.DecodeS2F14 fills, and a failed decode leaves
        /// that list cleared.
        /// </summary>
        public delegate int callback_S2F14(int end_status, TV_VALUE_LIST list, uint upara);
        public delegate int callback_S2F14_ptr(int end_status, TV_VALUE_LIST list, IntPtr save_ptr);
        /// <summary>
        /// S2F16 reports only an acknowledgement code.
        /// </summary>
        public delegate int callback_S2F16(int end_status, int ack, uint upara);
        public delegate int callback_S2F16_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion

        #region  ===== define for S2F18 macro ======
        /// <summary>
        /// The reply's time data is delivered as a string.
        /// </summary>
        public delegate int callback_S2F18(int end_status, string time_data, uint upara);
        public delegate int callback_S2F18_ptr(int end_status, string time_data, IntPtr save_ptr);
        #endregion

        #region  ===== define for S6F2 macro ======
        public delegate int callback_S6F2(int end_status, int ack, uint upara);
        public delegate int callback_S6F2_ptr(int end_status, int ack, IntPtr save_ptr);
        /// <summary>
        /// S6F12 carries the ceid as well as the ack.
        /// </summary>
        public delegate int callback_S6F12(int end_status, int ack, uint ceid, uint upara);
        public delegate int callback_S6F12_ptr(int end_status, int ack, uint ceid, IntPtr save_ptr);
        /// <summary>
        /// Event content arrives as a TCE_CONTENT.
        /// </summary>
        public delegate int callback_S6F16(int end_status, TCE_CONTENT t_info, uint upara);
        public delegate int callback_S6F16_ptr(int end_status, TCE_CONTENT t_info, IntPtr save_ptr);

    
        #endregion

        #region  ===== define for S6F20 macro ======
        /// <summary>
        /// Report content arrives as a TRP_CONTENT; S6F24 below reports only an ack.
        /// </summary>
        public delegate int callback_S6F20(int end_status, TRP_CONTENT t_info, uint upara);
        public delegate int callback_S6F20_ptr(int end_status, TRP_CONTENT t_info, IntPtr save_ptr);
        public delegate int callback_S6F24(int end_status, int ack, uint upara);
        public delegate int callback_S6F24_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion

        #region  ===== define for S5F2 macro ======
        public delegate int callback_S5F2(int end_status, uint alid, uint upara);
        public delegate int callback_S5F2_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S5F4(int end_status, int ack, uint upara);
        public delegate int callback_S5F4_ptr(int end_status, int ack, IntPtr save_ptr);
        /// <summary>
        /// The S5F6 result arrives as a TAL_S5F6_LIST.
        /// </summary>
        public delegate int callback_S5F6(int end_status, TAL_S5F6_LIST list, uint upara);
        public delegate int callback_S5F6_ptr(int end_status, TAL_S5F6_LIST list, IntPtr save_ptr);
        #endregion

        #region  ===== define for S2F32 macro ======
        /// <summary>
        /// S2F32 through S2F38 all share the ack-only shape.
        /// </summary>
        public delegate int callback_S2F32(int end_status, int ack, uint upara);
        public delegate int callback_S2F32_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S2F34(int end_status, int ack, uint upara);
        public delegate int callback_S2F34_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S2F36(int end_status, int ack, uint upara);
        public delegate int callback_S2F36_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S2F38(int end_status, int ack, uint upara);
        public delegate int callback_S2F38_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion


        #region  ===== define for P&PJob macro ======
        /// <summary>
        /// S14F10 and S14F12 both deliver error details in a TOBJ_S14_ERR_INFO.
        /// </summary>
        public delegate int callback_S14F10(int end_status, TOBJ_S14_ERR_INFO erS14info, uint upara);
        public delegate int callback_S14F10_ptr(int end_status, TOBJ_S14_ERR_INFO erS14info, IntPtr save_ptr);
        public delegate int callback_S14F12(int end_status, TOBJ_S14_ERR_INFO erS14info, uint upara);
        public delegate int callback_S14F12_ptr(int end_status, TOBJ_S14_ERR_INFO erS14info, IntPtr save_ptr);

        #region ===== define for callback S16F28 ======
        /// <summary>
        /// Command errors arrive as a TCJ_CMD_ERR_INFO.
        /// </summary>
        public delegate int callback_S16F28(int end_status, TCJ_CMD_ERR_INFO info, uint upara);
        public delegate int callback_S16F28_ptr(int end_status, TCJ_CMD_ERR_INFO info, IntPtr save_ptr);
        #endregion

        #region ===== define for callback S16F22 ======
        /// <summary>
        /// S16F22 delivers one int, prj_space, in place of an ack.
        /// </summary>
        public delegate int callback_S16F22(int end_status, int prj_space, uint upara);
        public delegate int callback_S16F22_ptr(int end_status, int prj_space, IntPtr save_ptr);
        /// <summary>
        /// S16F6 and S16F12 use TPRJ_ERR_INFO, S16F16 and S16F18 use TMPRJ_ERR_INFO, and S16F20
        /// returns a TPRJ_STATE_LIST.
        /// </summary>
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
        #endregion

        #region  ===== define for S15F10 macro ======
        /// <summary>
        /// S15F10, S15F18 and S15F8 each have their own response info type, while S15F14, S15F4 and
        /// S15F6 share TRCP_ERR_INFO.
        /// </summary>
        public delegate int callback_S15F10(int end_status, TRCP_S15F10_INFO rsp_info, uint upara);
        public delegate int callback_S15F10_ptr(int end_status, TRCP_S15F10_INFO rsp_info, IntPtr save_ptr);

        public delegate int callback_S15F14(int end_status, TRCP_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S15F14_ptr(int end_status, TRCP_ERR_INFO rsp_info, IntPtr save_ptr);
        #endregion

        #region  ===== define for S15F18 macro ======
        public delegate int callback_S15F18(int end_status, TRCP_S15F18_INFO rsp_info, uint upara);
        public delegate int callback_S15F18_ptr(int end_status, TRCP_S15F18_INFO rsp_info, IntPtr save_ptr);
        #endregion

        #region  ===== define for S15F4 macro ======
        public delegate int callback_S15F4(int end_status, TRCP_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S15F4_ptr(int end_status, TRCP_ERR_INFO rsp_info, IntPtr save_ptr);
        #endregion

        #region  ===== define for S15F6 macro ======
        public delegate int callback_S15F6(int end_status, TRCP_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S15F6_ptr(int end_status, TRCP_ERR_INFO rsp_info, IntPtr save_ptr);
        #endregion

        #region  ===== define for S15F8 macro ======
        public delegate int callback_S15F8(int end_status, TRCP_S15F8_INFO rsp_info, uint upara);
        public delegate int callback_S15F8_ptr(int end_status, TRCP_S15F8_INFO rsp_info, IntPtr save_ptr);
        #endregion

        #region  ===== define for S7F18 macro ======
        /// <summary>
        /// S7F20 delivers a TPPID_LIST; S7F18 reports only an ack.
        /// </summary>
        public delegate int callback_S7F20(int end_status, TPPID_LIST list, uint upara);
        public delegate int callback_S7F20_ptr(int end_status, TPPID_LIST list, IntPtr save_ptr);

        public delegate int callback_S7F18(int end_status, int ack, uint upara);
        public delegate int callback_S7F18_ptr(int end_status, int ack, IntPtr save_ptr);

        #endregion


        #region  ===== define for S2F42/S2F50 macro ======
        /// <summary>
        /// S2F50 and S2F42 share TRCMD_ERR_INFO for their results.
        /// </summary>
        public delegate int callback_S2F50(int end_status, TRCMD_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S2F50_ptr(int end_status, TRCMD_ERR_INFO rsp_info, IntPtr save_ptr);
        public delegate int callback_S2F42(int end_status, TRCMD_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S2F42_ptr(int end_status, TRCMD_ERR_INFO rsp_info, IntPtr save_ptr);
        #endregion

        #region  ===== define for S2F44 macro ======
        /// <summary>
        /// S2F44 errors arrive as a TSPOOL_ERR_INFO.
        /// </summary>
        public delegate int callback_S2F44(int end_status, TSPOOL_ERR_INFO rsp_info, uint upara);
        public delegate int callback_S2F44_ptr(int end_status, TSPOOL_ERR_INFO rsp_info, IntPtr save_ptr);
        #endregion

        #region  ===== define for S2F46/S2F48 macro ======
        /// <summary>
        /// S2F48 delivers a TLIMIT_RSP_LIST, and S2F46 a TLIMIT_ERR_LIST.
        /// </summary>
        public delegate int callback_S2F48(int end_status, TLIMIT_RSP_LIST rsp_info, uint upara);
        public delegate int callback_S2F48_ptr(int end_status, TLIMIT_RSP_LIST rsp_info, IntPtr save_ptr);
        public delegate int callback_S2F46(int end_status, TLIMIT_ERR_LIST rsp_info, uint upara);
        public delegate int callback_S2F46_ptr(int end_status, TLIMIT_ERR_LIST rsp_info, IntPtr save_ptr);
        /// <summary>
        /// An event signature rather than a reply callback: it returns void and gets a vid, the
        /// value as a string, and a direction code.
        /// </summary>
        public delegate void LimitEventHandler(uint vid, string value, int direction);
        #endregion

        #region  ===== define for S3F18/S3F24/S3F26 macro ======
        /// <summary>
        /// S3F18, S3F24 and S3F26 share TCACT_ERR_INFO; S3F28 below uses TACCESS_ERR_INFO.
        /// </summary>
        public delegate int callback_S3F18(int end_status, TCACT_ERR_INFO erinfo, uint upara);
        public delegate int callback_S3F18_ptr(int end_status, TCACT_ERR_INFO erinfo, IntPtr save_ptr);
        public delegate int callback_S3F24(int end_status, TCACT_ERR_INFO erinfo, uint upara);
        public delegate int callback_S3F24_ptr(int end_status, TCACT_ERR_INFO erinfo, IntPtr save_ptr);
        public delegate int callback_S3F26(int end_status, TCACT_ERR_INFO erinfo, uint upara);
        public delegate int callback_S3F26_ptr(int end_status, TCACT_ERR_INFO erinfo, IntPtr save_ptr);
        #endregion

        #region  ===== define for S3F28 macro ======
        public delegate int callback_S3F28(int end_status, TACCESS_ERR_INFO erinfo, uint upara);
        public delegate int callback_S3F28_ptr(int end_status, TACCESS_ERR_INFO erinfo, IntPtr save_ptr);
        #endregion

        #region  delfine for S7F2 macro ======
        /// <summary>
        /// S7F2 delivers ppgnt in place of an ack.
        /// </summary>
        public delegate int callback_S7F2(int end_status, int ppgnt, uint upara);
        public delegate int callback_S7F2_ptr(int end_status, int ppgnt, IntPtr save_ptr);
        #endregion

        #region  delfine for S7F26 macro ======
        /// <summary>
        /// The S7F26 result arrives as a TFPP_INFO.
        /// </summary>
        public delegate int callback_S7F26(int end_status, TFPP_INFO info, uint upara);
        public delegate int callback_S7F26_ptr(int end_status, TFPP_INFO info, IntPtr save_ptr);
        #endregion

        #region ===== define for S7F28 macro ======
        /// <summary>
        /// S7F28 passes an int named dummy, so the call carries only the end status and the user
        /// value.
        /// </summary>
        public delegate int callback_S7F28(int end_status, int dummy, uint upara);
        public delegate int callback_S7F28_ptr(int end_status, int dummy, IntPtr save_ptr);
        #endregion

        #region ===== define for S7F24 macro ======
        /// <summary>
        /// S7F24, S7F30, S2F24 and the S10 replies all use the ack-only shape.
        /// </summary>
        public delegate int callback_S7F24(int end_status, int ack, uint upara);
        public delegate int callback_S7F24_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion


        #region ===== define for S7F30 macro ======
        public delegate int callback_S7F30(int end_status, int ack, uint upara);
        public delegate int callback_S7F30_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion

        #region ===== define for S2F24 macro ======
        public delegate int callback_S2F24(int end_status, int ack, uint upara);
        public delegate int callback_S2F24_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion

        #region  delfine for S10F2/S10F4 macro ======
        public delegate int callback_S10F2(int end_status, int ack, uint upara);
        public delegate int callback_S10F2_ptr(int end_status, int ack, IntPtr save_ptr);
        public delegate int callback_S10F4(int end_status, int ack, uint upara);
        public delegate int callback_S10F4_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion

        #region  delfine for S10F6 macro ======
        public delegate int callback_S10F6(int end_status, int ack, uint upara);
        public delegate int callback_S10F6_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion


        #endregion


        #region  define for S7F4 macro ======
        /// <summary>
        /// S7F4 is ack-only, and S7F6 delivers a TPP_INFO.
        /// </summary>
        public delegate int callback_S7F4(int end_status, int ack, uint upara);
        public delegate int callback_S7F4_ptr(int end_status, int ack, IntPtr save_ptr);
        #endregion

        #region  define for S7F6 macro ======
        public delegate int callback_S7F6(int end_status, TPP_INFO info, uint upara);
        public delegate int callback_S7F6_ptr(int end_status, TPP_INFO info, IntPtr save_ptr);
        #endregion

        #region === S1F16 delegate ====

        /// <summary>
        /// S1F16 and S1F18 are ack-only as well.
        /// </summary>
        public delegate int callback_S1F16(int end_status, int ack, uint upara);
        public delegate int callback_S1F16_ptr(int end_status, int ack, IntPtr save_ptr);

        #endregion

        #region === S1F18 delegate ====

        public delegate int callback_S1F18(int end_status, int ack, uint upara);
        public delegate int callback_S1F18_ptr(int end_status, int ack, IntPtr save_ptr);

        #endregion

        #region === delegate define for Event ====
        /// <summary>
        /// Event signature with a trid and the message by ref, returning void.
        /// </summary>
        public delegate void PrilavelMsgPollEventHandler(uint trid, ref DSHMSG smsg);
        #endregion

    }
}
