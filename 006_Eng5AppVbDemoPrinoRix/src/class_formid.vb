''' <summary>
''' The open windows, one shared field a window. formMain sets a field when it opens the window,
''' and the window sets it back to Nothing in its FormClosing.
''' </summary>
Class class_formid
    Public Shared fm As formMain
    Public Shared fLog As formLog
    Public Shared fEC As formEC
    Public Shared fSV As formSV
    Public Shared fDV As formDV
    Public Shared fV As formV
    Public Shared fTRACE As formTRACE
    Public Shared fLIMIT As formLIMIT
    Public Shared fCE As formCE
    Public Shared fRP As formRP
    Public Shared fAL As formAL
    Public Shared fPP As formPP
    Public Shared fFPP As formFPP
    Public Shared fRCP As formRCP
    Public Shared fCAR As formCAR
    Public Shared fSUBST As formSUBST
    Public Shared fS10F1 As formS10F1
    Public Shared fCJ As formCJ
    Public Shared fPRJ As formPRJ
    Public Shared fSPOOL As formSPOOL
    Public Shared fSendReq As formSendReq
    Public Shared fPORT As formPort
    Public Shared fS2F41 As formS2F41
    Public Shared fS2F49 As formS2F49
    Public Shared fS3F17 As formS3F17
    Public Shared fAckSet As formAckSet
    Public Shared fRestore As formRestore
End Class

' class_form_info の番号 (FX_xx) の別名
Enum FORM_ID
    ID_PORT = class_form_info.FX_PORT
End Enum

Enum CLASS_FORMS_NO
    S10Fx = class_form_info.FX_TERM_MSG
End Enum

Partial Class class_form_info
    Enum FORM_INFO_TOP
        IF_FORM_SPOOL = FX_SPOOL
    End Enum

    Enum FormId
        SendReq = FX_SEND_REQ
    End Enum
End Class
