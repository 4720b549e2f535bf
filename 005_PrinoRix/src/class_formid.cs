namespace PrinoRix
{
    /// <summary>
    /// The open windows, one shared field a window. formMain sets a field when it opens the window,
    /// and the window sets it back to null in its FormClosing.
    /// </summary>
    class class_formid
    {
        public static formMain fm;
        public static formLog fLog;
        public static formEC fEC;
        public static formSV fSV;
        public static formDV fDV;
        public static formV fV;
        public static formTRACE fTRACE;
        public static formLIMIT fLIMIT;
        public static formCE fCE;
        public static formRP fRP;
        public static formAL fAL;
        public static formPP fPP;
        public static formFPP fFPP;
        public static formRCP fRCP;
        public static formCAR fCAR;
        public static formSUBST fSUBST;
        public static formS10F1 fS10F1;
        public static formCJ fCJ;
        public static formPRJ fPRJ;
        public static formSPOOL fSPOOL;
        public static formSendReq fSendReq;
        public static formPort fPORT;
        public static formS2F41 fS2F41;
        public static formS2F49 fS2F49;
        public static formS3F17 fS3F17;
        public static formAckSet fAckSet;
        public static formRestore fRestore;
        public static form_S9Fx f_s9fx;

        // class_form_info の番号 (FX_xx) の別名
        public enum T_FORM_ID
        {
            restore = class_form_info.FX_RESTORE
        }
    }

    /// <summary>
    /// formCE: its class_form_info slot and the messages its send threads post to its own window
    /// (count shown, CEID selection moved on).
    /// </summary>
    enum WM_EQ4
    {
        FM_CLOSED_CE = class_form_info.FX_CE,
        FM_SET_CE_COUNNT = 3005,
        FM_CE_LIST_INDEX_UP = 3006
    }
}
