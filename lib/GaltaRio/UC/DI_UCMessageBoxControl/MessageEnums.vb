Namespace GaltaRio.UC.DI_UCMessageBoxControl

    ''' <summary>The icon of a message box. Callers spell one icon in several ways: those names share a value.</summary>
    Public Enum Msg_IconType
        ''' <summary>
        ''' Code compares these values, never the names, so each alias behaves like the first name
        ''' with its value. Enum.ToString on such a value may return any of the names that share it.
        ''' </summary>
        Information = 1
        INFO = 1
        ICON_INFO = 1
        DIICON_INFORMATION = 1
        DIInformationIcon = 1
        Inf_Icon = 1
        messagebox_info = 1
        mIInformation = 1
        mit_Information = 1
        MsgIcon_Info = 1
        MsgIcon_Information = 1
        msgInfo = 1
        Msg_Icon_Information = 1
        MSG_INFO = 1

        Question = 2
        DIICON_QUESTION = 2
        DIQuestionIcon = 2
        mbQuestion = 2
        vmMsgIcon_Question = 2

        [Error] = 3
        ERR = 3
        Err_Icon = 3
        ErrorIcon = 3
        ERROR_ICON = 3
        ICON_ERROR = 3
        enumError = 3
        MsgIcon_Error = 3
        Msg_Error = 3
        Critical = 3
        mICritical = 3

        Warning = 4
        diWarning = 4
        ICO_WARNING = 4
        MsgIcon_Warning = 4
        vmMsgIcon_Warning = 4
        WarningIcon = 4
        Exclamation = 4
        DIExclamation = 4
        DIICON_EXCLAMATION = 4
    End Enum

    ''' <summary>The buttons a message box offers. Callers spell one set in several ways: those names share a value.</summary>
    Public Enum Msg_ButtonType
        ''' <summary>
        ''' MessageBoxForm has cases only for CancelOK, YesNo and YESNOCANCEL. Value 1, and any
        ''' value not listed here, such as 0, gives a single OK button.
        ''' </summary>
        OK = 1
        OKOnly = 1
        OK_ONLY = 1
        btnOK = 1
        BUTTON_OK = 1
        DIBUTTONS_OK = 1
        DIOK = 1
        DIOkOnly = 1
        enumOnlyOK = 1
        ''' <summary>
        ''' This is a button type, not an icon: Information here means an OK-only box.
        ''' </summary>
        Information = 1
        mBTOk = 1
        mbt_OK = 1
        messagebox_ok = 1
        MsgBtn_OK = 1
        MsgButtons_OK = 1
        MsgButton_OK = 1
        msg_btnOK = 1
        MSG_BUTTON_OK = 1
        Msg_OK = 1
        vmMsgButt_OK = 1

        CancelOK = 2

        YesNo = 3
        Yes_No = 3
        DIBUTTONS_YESNO = 3
        DIYesNo = 3
        GaltaRioYesNo = 3
        MsgButtons_YesNo = 3
        MsgButton_YesNo = 3
        vmMsgButt_YESNO = 3

        YESNOCANCEL = 4
        YESNO_CANCEL = 4
        btnYesNoCancel = 4
    End Enum

    ''' <summary>The button the user pressed (values as System.Windows.Forms.DialogResult).</summary>
    Public Enum Msg_Buttons
        ''' <summary>
        ''' MessageBoxForm returns only these four values: the button pressed, or its default when
        ''' closed without a button.
        ''' </summary>
        OK = 1
        DIOK = 1

        CANCEL = 2
        btnCancel = 2

        YES = 6
        btnYes = 6
        Button_Yes = 6
        DIButton1 = 6
        DIBUTTON_YES = 6
        DIYes = 6
        vmMsgButt_Yes = 6

        NO = 7
        btnNo = 7
        MsgButton_No = 7
    End Enum

End Namespace
