''' <summary>
''' Test data: the text keys the program's screens and messages ask for (Messages, from
''' int_pW_LanguageText.getMessage calls) and the help pages they show (Help, the keys handed to
''' ShowHelp).
''' </summary>
Public Module TextKeys

    ''' <summary>
    ''' The keys are kept in ordinal (character-code) order, so capitals sort before lower case:
    ''' MsgCapt_Question and MsgQ_ChangeCards come before cmdAdd, and msgCapt_Question appears again
    ''' further down. Keys that differ only in letter case, such as msgInf_PasswordNotSupplied and
    ''' msginf_PasswordNotSupplied, are separate entries. An underscore sorts after capital letters,
    ''' which puts lbl_FillLicense after lblValue and msg_NoOwnerName after msgQ_RestoreFile.
    ''' </summary>
    Public ReadOnly Messages() As String = New String() {
        "MsgCapt_Question", "MsgQ_ChangeCards", "cmdAdd", "cmdAddDB", "cmdBack", "cmdCategory", "cmdLogIn", _
        "cmdSelectDB", "dtvCardImExcbxAction", "dtvCardImExcbxAction_Export", "dtvCardImExcbxAction_Import", _
        "dtvCardImExcbxFile", "dtvCardImExcbxLocation", "dtvCardImExtxtFileName", "dtvCardscbxFieldType", _
        "dtvCardscbxFields", "dtvCardslnkIcon", "dtvCardstxtFieldTitle", "dtvCardstxtName", "dtvCategorylnkCard", _
        "dtvCategorytxtDescription", "dtvCategorytxtName", "dtvDBAddcbxFile", "dtvDBAddcbxLocation", _
        "dtvFilecbxType", "dtvFilecbxType_File", "dtvFilecbxType_Signature", "dtvFilecbxType_Voice", _
        "dtvFilelnkAction_File", "dtvFilelnkAction_File_Choose", "dtvFilelnkAction_Note", "dtvFilelnkAction_Note_Edit", _
        "dtvFilelnkAction_Note_Enter", "dtvFilelnkAction_Note_Play", "dtvFilelnkAction_Note_Record", _
        "dtvFilelnkAction_Note_Stop", "dtvFiletxtDescription", "dtvFiletxtName", "dtvFiletxtName_Text_File", _
        "dtvFiletxtName_Text_Note", "dtvFiletxtName_Text_Wave", "dtvImExcbxAction", "dtvImExcbxAction_Export", _
        "dtvImExcbxAction_Import", "dtvImExcbxFile", "dtvImExcbxLocation", "dtvImExcbxType_Dest", "dtvImExcbxType_Source", _
        "dtvImExtxtFileName", "dtvImExtxtPassword", "dtvItemlnkCard", "dtvItemlnkCategory", "dtvLocklblIntro", _
        "dtvLocktxtPassword", "dtvLogInlblIntro", "dtvLogIntxtDatabase", "dtvLogIntxtPassword", "dtvPWGencbxDigits", _
        "dtvPWGencbxType", "dtvPWGencbxType_AlphaLower", "dtvPWGencbxType_AlphaMixed", "dtvPWGencbxType_AlphaNumLower", _
        "dtvPWGencbxType_AlphaNumMixed", "dtvPWGencbxType_AlphaNumUpper", "dtvPWGencbxType_AlphaUpper", _
        "dtvPWGencbxType_Numeric", "dtvPWGenlnkGenerate", "dtvPWGenlnkPassword", "dtvSettingscbxDefaultStorage", _
        "dtvSettingscbxFontsize", "dtvSettingscbxFontsize_Large", "dtvSettingscbxFontsize_Normal", "dtvSettingscbxFontsize_Small", _
        "dtvSettingscbxFontsize_Tiny", "dtvSettingscbxIdleTime", "dtvSettingschkEnableSound", "dtvSettingschkEnableSound_Text", _
        "dtvSettingschkSafeMode", "dtvSettingschkSafeMode_Text", "dtvSettingslblSafeMode", "dtvSettingstxtPass", _
        "dtvSettingstxtPassRep", "lblCardFieldMultiline", "lblCardFieldPassword", "lblCardFieldStandard", _
        "lblCardFieldURL", "lblCardFieldValue", "lblCardImExCaption", "lblCardsCaption_Add", "lblCardsCaption_Edit", _
        "lblCategoryCaption_Add", "lblCategoryCaption_Edit", "lblChoiceHeader_Cards", "lblChoiceHeader_Category", _
        "lblChoiceHeader_Database", "lblChoiceHeader_File", "lblCopy", "lblDBAddCaption", "lblDatabase", _
        "lblDescription", "lblExportDate", "lblExportTime", "lblField", "lblFileCaption_Edit", "lblFileCaption_New", _
        "lblHelpCaption", "lblIconsCaption", "lblImExCaption", "lblItemCaption_Edit", "lblItemCaption_New", _
        "lblLockCaption", "lblLogInHeader", "lblMinutes", "lblName", "lblNewCard", "lblNewCategory", _
        "lblNewItem", "lblNoneOfAvailableIcons", "lblPWGenCaption", "lblProgramDir", "lblRecords", "lblSettingsCaption", _
        "lblStandard", "lblValue", "lbl_FillLicense", "lbl_LicenseKey", "lbl_Registered", "mitCopy", _
        "mitCut", "mitDatabase", "mitDatabaseMaintenance", "mitDatabaseNew", "mitDatabaseOpen", "mitDatabaseSelect", _
        "mitExtras", "mitExtrasColor", "mitExtrasFirstSteps", "mitExtrasInfo", "mitExtrasPWGen", "mitExtrasRegister", _
        "mitNew", "mitNewCard", "mitNewCategory", "mitNewFile", "mitNewRecord", "mitPWGen", "mitPaste", _
        "mitProgram", "mitProgramCardImEx", "mitProgramCards", "mitProgramExit", "mitProgramImEx", "mitProgramPassword", _
        "mitProgramQuit", "mitProgramSettings", "msgCapt_Error", "msgCapt_NotRegistered", "msgCapt_Notice", _
        "msgCapt_Question", "msgErr_PasswordsNotIdentical", "msgErr_TryAgain", "msgErr_WrongLicense", _
        "msgErr_WrongPassword", "msgInf_CardExists", "msgInf_EnterValueFor", "msgInf_FileCheckedOut", _
        "msgInf_FileFolder", "msgInf_LandscapeNotSupportedYet", "msgInf_LargeFile", "msgInf_NoCardName", _
        "msgInf_NoCardSelected", "msgInf_NoCardToExport", "msgInf_NoCategory", "msgInf_NoCategoryName", _
        "msgInf_NoDatabaseSelected", "msgInf_NoFieldTitle", "msgInf_NoFileName", "msgInf_NoFileSelected", _
        "msgInf_NoItemName", "msgInf_NoLicenseKey", "msgInf_NoNoteTaken", "msgInf_NoValueFields", "msgInf_NotRegistered", _
        "msgInf_NotRegistered2", "msgInf_NothingRecorded", "msgInf_PasswordNotSupplied", "msgInf_StandardIcon", _
        "msgQ_DeleteCard", "msgQ_DeleteCategory", "msgQ_DeleteDatabaseFile", "msgQ_DeleteNote", "msgQ_DeleteOriginalFile", _
        "msgQ_DeleteRecord", "msgQ_FileExists", "msgQ_RestoreFile", "msg_NoOwnerName", "msginf_PasswordNotSupplied"}

    ''' <summary>
    ''' Uses the same ordinal order as Messages, so numbered pages sort by text rather than by
    ''' number: Help_FirstSteps10 to Help_FirstSteps13 sit between Help_FirstSteps1 and
    ''' Help_FirstSteps2, and Help_Main10 and Help_Main11 sit between Help_Main1 and Help_Main2. The
    ''' lower-case Help_cmd keys follow every capitalised Help_ key, and Overview, the one key
    ''' without the Help_ prefix, ends the list because O sorts after H.
    ''' </summary>
    Public ReadOnly Help() As String = New String() {
        "Help_CardImEx1", "Help_CardImEx2", "Help_CardImEx3", "Help_CardImEx4", "Help_CardImEx5", "Help_Cards1", _
        "Help_Cards2", "Help_Cards3", "Help_Cards4", "Help_Cards5", "Help_Cards6", "Help_Cards7", "Help_Category1", _
        "Help_Category2", "Help_Category3", "Help_Choice_Cards1", "Help_Choice_Cards2", "Help_Choice_Cards3", _
        "Help_Choice_Cards4", "Help_Choice_Category1", "Help_Choice_Category2", "Help_Choice_Category3", _
        "Help_Choice_Files1", "Help_Choice_Files2", "Help_Choice_Files3", "Help_Choice_Files4", "Help_Choice_Files5", _
        "Help_Choice_Files6", "Help_Choice_Files7", "Help_Choice_Files8", "Help_Choice_Safe1", "Help_Choice_Safe2", _
        "Help_Choice_Safe3", "Help_DBAdd1", "Help_DBAdd2", "Help_Details1", "Help_Details2", "Help_Details3", _
        "Help_Details4", "Help_File1", "Help_File2", "Help_File3", "Help_File4", "Help_File5", "Help_File6", _
        "Help_File7", "Help_FirstSteps1", "Help_FirstSteps10", "Help_FirstSteps11", "Help_FirstSteps12", _
        "Help_FirstSteps13", "Help_FirstSteps2", "Help_FirstSteps3", "Help_FirstSteps4", "Help_FirstSteps5", _
        "Help_FirstSteps6", "Help_FirstSteps7", "Help_FirstSteps8", "Help_FirstSteps9", "Help_Icons1", _
        "Help_Icons2", "Help_ImEx1", "Help_ImEx2", "Help_ImEx3", "Help_ImEx4", "Help_ImEx5", "Help_ImEx6", _
        "Help_Info1", "Help_Info2", "Help_Info3", "Help_Item1", "Help_Item2", "Help_Item3", "Help_Item4", _
        "Help_Item5", "Help_Lock1", "Help_Lock2", "Help_Lock3", "Help_LogIn1", "Help_LogIn2", "Help_LogIn3", _
        "Help_LogIn4", "Help_LogIn5", "Help_LogIn6", "Help_Main1", "Help_Main10", "Help_Main11", "Help_Main2", _
        "Help_Main3", "Help_Main4", "Help_Main5", "Help_Main6", "Help_Main7", "Help_Main8", "Help_Main9", _
        "Help_PWGen1", "Help_PWGen2", "Help_PWGen3", "Help_PWGen4", "Help_PWGen5", "Help_Settings1", _
        "Help_Settings2", "Help_Settings3", "Help_Settings4", "Help_Settings5", "Help_Settings6", "Help_Settings7", _
        "Help_cmdAdd", "Help_cmdBack", "Help_cmdCancel", "Help_cmdDel", "Help_cmdEdit", "Help_cmdHelp", _
        "Help_cmdLock", "Help_cmdOK", "Overview"}

End Module
