''' <summary>
''' The first-start assistant. Assistent runs before the login screen shows for the first time and
''' leads the user to a first safe; SecondStep runs at the first login into that safe and offers to
''' create its first category.
''' </summary>
Public Class cls_Assistent

#Region "Methods"

    ''' <summary>
    ''' Welcomes the user, shows the first steps (help pages with the overview, images from
    ''' Images) and then opens frm_DB for a new safe, which creates the safe and makes it the
    ''' active one. If no safe is created, the user chooses: try again (Yes), go on to the login
    ''' screen without a safe (No) or quit the program (Cancel). Cancel ends the process at once:
    ''' the login screen is still loading, and Application.Exit there fails under Mono.
    ''' </summary>
    Public Function Assistent(ByVal Images As ImageList) As Boolean

        MessageBox.Show(intLT.getMessage("msgInf_AssistentWelcome"), intLT.getMessage("mitExtrasFirstSteps"), _
                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        ' The same pages as the menu entry First steps, with the overview after the first page.
        ShowHelp(Nothing, Images, TBARTYPE.HELP, "mitExtrasFirstSteps", _
                 New String() {"Help_FirstSteps1", "Help_FirstSteps2", "Help_FirstSteps3", "Help_FirstSteps4", _
                               "Help_FirstSteps5", "Help_FirstSteps6", "Help_FirstSteps7", "Help_FirstSteps8", _
                               "Help_FirstSteps9", "Help_FirstSteps10", "Help_FirstSteps11", "Help_FirstSteps12", _
                               "Help_FirstSteps13"}, False, True)

        Dim frmDB As frm_DB
        Dim boolCreated As Boolean
        Do
            frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, 0)
            boolCreated = (frmDB.ShowDialog() = DialogResult.OK)
            frmDB.Dispose()
            If boolCreated Then Return True

            Select Case MessageBox.Show(intLT.getMessage("msgQ_AssistentNoSafe"), intLT.getMessage("msgCapt_Question"), _
                                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Case DialogResult.No
                    ' The login screen offers New safe as well.
                    Return True
                Case DialogResult.Cancel
                    Environment.Exit(0)
                    Return False
            End Select
        Loop

    End Function

    ''' <summary>
    ''' Runs at the first login into the safe made by the assistant. A safe that has categories
    ''' already needs nothing. Otherwise the user is asked whether to create the first category,
    ''' and frm_Category opens for it. Returns True when a category was created; frm_Main then
    ''' opens the category chooser so the user can choose it. Images is not needed here.
    ''' </summary>
    Public Function SecondStep(ByVal Images As ImageList, ByVal Safe As cls_SafeDB) As Boolean

        If Safe.CategoryList.Rows.Count > 0 Then Return False

        If MessageBox.Show(intLT.getMessage("msgQ_AssistentCategory"), intLT.getMessage("msgCapt_Question"), _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
            Return False
        End If

        Dim frmCategory As frm_Category
        If Safe.SAFE Then
            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, False, 0)
        Else
            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, False, 0)
        End If
        Dim boolCreated As Boolean = (frmCategory.ShowDialog() = DialogResult.OK)
        frmCategory.Dispose()

        Return boolCreated

    End Function

#End Region

End Class
