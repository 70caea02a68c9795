Namespace GaltaRio.UC.DI_UCMessageBoxControl

    ''' <summary>
    ''' The messages of the application. A constant's name is the key of its text in the
    ''' language file; MessageBoxControl.ShowMsg finds the name from the value.
    ''' </summary>
    Public NotInheritable Class DIMessage

        ''' <summary>Messages of the graph wizard, keyed by their number.</summary>
        Public Enum MsgNum
            ''' <summary>
            ''' ShowMsg keys an enum value by its own name, not through GetName. MsgNum.E0003
            ''' therefore looks up "E0003", while the constant with the same value 3,
            ''' Calc_SelectDataFields, looks up "Calc_SelectDataFields".
            ''' </summary>
            E0003 = 3
            E0012 = 12
            E0013 = 13
        End Enum

        ''' <summary>
        ''' The values run from 1 to 121 with no gaps or repeats, so GetName maps each value back to
        ''' exactly one name. The language key is the name, not the number: renaming a constant
        ''' changes which text is shown. A new constant needs an unused value, or GetName returns
        ''' whichever field with that value reflection lists first.
        ''' </summary>
        Public Const Calc_InvalidDesignatedWeight As Integer = 1
        Public Const Calc_NoValidFormula As Integer = 2
        Public Const Calc_SelectDataFields As Integer = 3
        Public Const Calc_SelectIC As Integer = 4
        Public Const CANNOT_WRITEFILE As Integer = 5
        Public Const ConfirmDeletePresentation As Integer = 6
        Public Const Convert_To_DI6Format As Integer = 7
        Public Const Delete As Integer = 8
        Public Const DeleteGalleryPresentation As Integer = 9
        Public Const DeleteLegendFile As Integer = 10
        Public Const DepolyDILite As Integer = 11
        Public Const DIConfirmCloseApp As Integer = 12
        Public Const DIMsgSelectDBBothIdTime As Integer = 13
        Public Const DISelectAtleastOneIndicatorAreaTimePeriod As Integer = 14
        Public Const DISelectAtleastOneIndicatorAreaTimePeriodChangeView As Integer = 15
        Public Const E32 As Integer = 16
        Public Const enumEnterValidFont As Integer = 17
        Public Const ErrLoadSelFile As Integer = 18
        Public Const errmsg_PresentationToolsErrorMessage As Integer = 19
        Public Const errmsg_PresentationToolsFileExistsErrorMessage As Integer = 20
        Public Const errmsg_PresentationToolsModifyPresentationNameErrorMessage As Integer = 21
        Public Const errmsg_PresentationToolsNoRowErrorMessage As Integer = 22
        Public Const ErrorDataviewGen As Integer = 23
        Public Const ErrorMessage As Integer = 24
        Public Const ErrorOccurred As Integer = 25
        Public Const E_EXCEL_NOT_INSTALLED As Integer = 26
        Public Const FAILED_TO_GENERATE_REFRESHED_PRESENTATION As Integer = 27
        Public Const FileNameRequired As Integer = 28
        Public Const FILENAME_UNSPECIFIED As Integer = 29
        Public Const Files_Exist As Integer = 30
        Public Const File_Name_Already_Exists As Integer = 31
        Public Const FILE_NOT_FOUND As Integer = 32
        Public Const GALLERY_EDIT_FAILED As Integer = 33
        Public Const Gallery_Messages_Select_Single_Presentation As Integer = 34
        Public Const Graph_MetadataSameTypeDragDropAllowedOnly As Integer = 35
        Public Const ID1313 As Integer = 36
        Public Const Import_SelectOneItem As Integer = 37
        Public Const InvalidAreaLevelForData As Integer = 38
        Public Const Invalid_file_format As Integer = 39
        Public Const INVALID_METADATA_COMBINATION As Integer = 40
        Public Const Invalid_Selections As Integer = 41
        Public Const INVALID_START_FILE As Integer = 42
        Public Const LOAD_PRESENTATION_FAILED As Integer = 43
        Public Const LOW_MEMORY As Integer = 44
        Public Const MapAlreadyExists As Integer = 45
        Public Const Map_InvalidPicture As Integer = 46
        Public Const mMsg_Generate_TableExecl As Integer = 47
        Public Const MSG00012 As Integer = 48
        Public Const MSG00013 As Integer = 49
        Public Const MSG0005 As Integer = 50
        Public Const MSG0022 As Integer = 51
        Public Const MSG0091 As Integer = 52
        Public Const MSG0195_Report_Exists As Integer = 53
        Public Const MSG0213_ReportName_Blank As Integer = 54
        Public Const MSG0261 As Integer = 55
        Public Const MSG0262 As Integer = 56
        Public Const MSG0303 As Integer = 57
        Public Const MSG0363 As Integer = 58
        Public Const MSG0378 As Integer = 59
        Public Const MSG0401 As Integer = 60
        Public Const MSG0527 As Integer = 61
        Public Const MSG1006 As Integer = 62
        Public Const MSG1017_3 As Integer = 63
        Public Const MSG2020 As Integer = 64
        Public Const MsgError_CannotOpenFile As Integer = 65
        Public Const MsgFileAlreadyExist As Integer = 66
        Public Const MsgId_ConfirmDelete As Integer = 67
        Public Const MsgId_FileExist As Integer = 68
        Public Const MsgId_InvalidInput As Integer = 69
        Public Const MsgId_InvalidName As Integer = 70
        Public Const MsgInput_Name As Integer = 71
        Public Const MsgInvalidBoundaryAttributeValue_3004 As Integer = 72
        Public Const MsgInvalidFontSetting As Integer = 73
        Public Const MsgInvldLngFile As Integer = 74
        Public Const MsgLngFileNotCopied As Integer = 75
        ''' <summary>
        ''' MsgNoData (76) and MSG_NO_DATA (91) have different values, so each is looked up under
        ''' its own key. Giving them one value would let only one of the two names ever be used.
        ''' </summary>
        Public Const MsgNoData As Integer = 76
        Public Const msgQuestionApplyDefaultSettings As Integer = 77
        Public Const MsgUI_R5_DatabaseLocked As Integer = 78
        Public Const msgUnableToOpenCurrentDocument As Integer = 79
        Public Const Msg_22 As Integer = 80
        Public Const Msg_CONFIRM_DELETEOBJECT As Integer = 81
        Public Const Msg_DeleteReport As Integer = 82
        Public Const MSG_ENTER_MANDATORY_FIELDS As Integer = 83
        Public Const MSG_ENTER_VALID_EMAIL As Integer = 84
        Public Const MSG_errorOpenfileEdit As Integer = 85
        Public Const Msg_ERROR_READING_TEMPLATE As Integer = 86
        Public Const msg_EXISTING_FILE_OVERWRITE As Integer = 87
        Public Const msg_FileLocked As Integer = 88
        Public Const MSG_frmSaveonClose As Integer = 89
        Public Const msg_GeneralMessage As Integer = 90
        Public Const MSG_NO_DATA As Integer = 91
        Public Const MSG_NO_IND_SEL As Integer = 92
        Public Const Msg_No_Template_File As Integer = 93
        Public Const Msg_OBJECTNAME_EXISTS As Integer = 94
        Public Const MSG_PLEASE_CONNECT_TO_INTERNET As Integer = 95
        Public Const MSG_Presentationerror_LoadOpen As Integer = 96
        Public Const msg_PresentationNotExist As Integer = 97
        Public Const Msg_SelectReportToPerformAction As Integer = 98
        Public Const NoInternetConnection As Integer = 99
        Public Const NoPresentationSelected As Integer = 100
        Public Const Nossearchresultsfound As Integer = 101
        Public Const No_records_found As Integer = 102
        Public Const OBJECT_IN_USE As Integer = 103
        ''' <summary>
        ''' PathTooLong (104) and PATH_TOO_LONG (105) likewise keep separate values and separate
        ''' language keys.
        ''' </summary>
        Public Const PathTooLong As Integer = 104
        Public Const PATH_TOO_LONG As Integer = 105
        Public Const PCM_Already_Exists As Integer = 106
        Public Const PerminisionDenied As Integer = 107
        Public Const PresentationFileAlreadyExists As Integer = 108
        Public Const PresentationOpened As Integer = 109
        Public Const Presentation_is_either_open_or_blocked As Integer = 110
        Public Const ReportExists As Integer = 111
        Public Const SelectedIU_NotAvailable As Integer = 112
        Public Const Select_File_One_Table As Integer = 113
        Public Const Table_Open_Error As Integer = 114
        Public Const TimePeriodEmpty As Integer = 115
        Public Const Too_Many_Selections As Integer = 116
        Public Const TP_NotValid As Integer = 117
        Public Const WARNING_SAVE_PRESENTATION As Integer = 118
        ''' <summary>
        ''' A Visual Basic name cannot start with a digit, so these names carry a leading
        ''' underscore. GetName returns the underscore as part of the key, e.g. "_1058" for 119.
        ''' </summary>
        Public Const _1058 As Integer = 119
        Public Const _1079 As Integer = 120
        Public Const _1080 As Integer = 121

        ''' <summary>The name of the message constant that has this value, or "" if there is none.</summary>
        Friend Shared Function GetName(ByVal value As Integer) As String
            ' GetFields with Public and Static returns the shared fields of DIMessage itself, not
            ' the members of the nested MsgNum enum. IsLiteral keeps only Const fields, and
            ' GetValue(Nothing) reads them without an instance. Each call scans all the fields in
            ' turn, e.g. 105 gives "PATH_TOO_LONG". Every constant here is an Integer, but any
            ' other public Const would also go through CInt, which throws for text that is not a
            ' number.
            For Each oField As Reflection.FieldInfo In GetType(DIMessage).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                If oField.IsLiteral AndAlso CInt(oField.GetValue(Nothing)) = value Then Return oField.Name
            Next
            ' Returned for any value outside 1 to 121, such as 0 or -1. GetMessageText then shows
            ' the number itself as the message.
            Return String.Empty
        End Function

    End Class

End Namespace
