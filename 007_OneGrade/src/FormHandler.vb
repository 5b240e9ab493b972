Module FormHandler


    ''' <summary>
    ''' Win32 SetParent returns the previous parent handle, or zero on failure. OpenForm does not
    ''' check the result.
    ''' </summary>
    Friend Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Integer
    Friend Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Friend Declare Function BringWindowToTop Lib "user32" (ByVal hWnd As IntPtr) As Boolean


    ''' <summary>
    ''' Closes every open window named frmForm.Name plus "_Details" or "_Details2", then closes
    ''' frmForm itself. Returns True only when every such window closed and frmForm.Close was
    ''' called. If any stays open, frmForm stays open and False is returned.
    ''' </summary>
    Public Function CloseForm(ByVal frmForm As Form) As Boolean

        'assume failure
        CloseForm = False
        'flag unsuccessfully closed (failed)
        Dim blnClosingFailed As Boolean = True
        'close all open child forms first so can close with a single click of the forms Close Form button
        Dim LoopCount As Integer = 0 'count how often loop has iterated through the open forms
        Dim intCount As Integer
        Dim intOpenForms As Integer
        ' The count is taken once, so forms opened while the loop runs are not checked.
        Dim intFormsToCheck As Integer = System.Windows.Forms.Application.OpenForms.Count 'number of open forms when the loop starts
        Do While LoopCount < intFormsToCheck
            ' The match is on the exact Name. For a form named "Student", only "Student_Details"
            ' and "Student_Details2" are closed.
            If System.Windows.Forms.Application.OpenForms.Item(LoopCount).Name = frmForm.Name & "_Details" Or System.Windows.Forms.Application.OpenForms.Item(LoopCount).Name = frmForm.Name & "_Details2" Then
                'found open detail form so close it
                intOpenForms = System.Windows.Forms.Application.OpenForms.Count
                System.Windows.Forms.Application.OpenForms.Item(LoopCount).Close()
                intCount = System.Windows.Forms.Application.OpenForms.Count
                'if the forms close then the total count of open forms will be smaller than when started the loop, so the loop count must also be adjusted downwards to stop an error
                If intOpenForms > intCount Then
                    ' A closed form leaves OpenForms and later forms shift down one index, so the
                    ' same index is checked again and the limit drops. With 3 forms and index 1
                    ' closed, index 1 is checked next and the limit becomes 2.
                    LoopCount = (LoopCount - 1)
                    intFormsToCheck = (intFormsToCheck - 1)
                Else 'form hasn't closed
                    ' Close can be cancelled, leaving the count unchanged. blnClosingFailed stays
                    ' True only while every detail form has closed, and False here keeps frmForm
                    ' open below.
                    blnClosingFailed = False
                End If

            End If
            LoopCount = (LoopCount + 1)
        Loop


        If blnClosingFailed = True Then
            frmForm.Close()
            CloseForm = True
        End If

    End Function

    ''' <summary>
    ''' Returns True when any open form has the same Name as frmForm, whether or not it is the same
    ''' instance.
    ''' </summary>
    Public Function IsFormOpen(ByVal frmForm As Form) As Boolean
        'assume form not open
        IsFormOpen = False
        Dim LoopCount As Integer = 0
        Dim intOpenForms As Integer = System.Windows.Forms.Application.OpenForms.Count
        ''need to loop through open form from first to last or when forms closed in the save changes sub
        ''(which open the summary form) when the forms close the index count adjusts down to compensate
        ''which disrupts the procedure
        Do While LoopCount < intOpenForms
            If System.Windows.Forms.Application.OpenForms.Item(LoopCount).Name = frmForm.Name Then
                'form is open
                IsFormOpen = True
                'set the loop count so that the loop matches the number of open forms
                intOpenForms = (intOpenForms - 1)
                LoopCount = (LoopCount - 1)
            End If
            'increase loop count
            LoopCount = (LoopCount + 1)
        Loop


    End Function

    ''' <summary>
    ''' Shows the details form named by frmDetailsForm inside Main, centred over its client area,
    ''' and disables frmParentForm. The string must equal one of the names below. Any other value
    ''' shows Sample_Details.
    ''' </summary>
    Public Sub OpenForm(ByVal frmParentForm As Form, ByVal frmDetailsForm As String)
        'prefix of added details form is fixed (frmDetailFormRequested) so must ensure that summary and related details form share same prefix e.g. Student-
        Dim frmNewform As Form = Sample_Details
        ''Details forms must be done one by one as need to ensure that type of details form required is launched. Also means that
        ''do not have to run these through the form attributes first(which launches details with 'new' settings)


        'set new form instance to user requested form type
        If frmDetailsForm = "ImportData_Details" Then
            frmNewform = ImportData_Details
        End If

        If frmDetailsForm = "Qualification_Details" Then
            frmNewform = Qualification_Details
        End If

        If frmDetailsForm = "L3VAStudent_Details" Then
            frmNewform = L3VAStudent_Details
        End If

        If frmDetailsForm = "Enrolment_Details" Then
            frmNewform = Enrolment_Details
        End If
        If frmDetailsForm = "EntryLearningAimType_Details" Then
            frmNewform = EntryLearningAimType_Details
        End If
        If frmDetailsForm = "EntryLearningAimTypeGrade_Details" Then
            frmNewform = EntryLearningAimTypeGrade_Details
        End If
        If frmDetailsForm = "SystemUserAccount_Details" Then
            frmNewform = SystemUserAccount_Details
        End If
        If frmDetailsForm = "UserAccount_Details" Then
            frmNewform = UserAccount_Details
        End If
        If frmDetailsForm = "StaffAccount_Details" Then
            frmNewform = StaffAccount_Details
        End If
        If frmDetailsForm = "StudentAccount_Details" Then
            frmNewform = StudentAccount_Details
        End If
        If frmDetailsForm = "L3VAAnalysis_Details" Then
            frmNewform = L3VAAnalysis_Details
        End If
        If frmDetailsForm = "L3VAAnalysisCA_Details" Then
            frmNewform = L3VAAnalysisCA_Details
        End If
        If frmDetailsForm = "StudentQOE_Details" Then
            frmNewform = StudentQOE_Details
        End If
        If frmDetailsForm = "StudentQOEByQual_Details" Then
            frmNewform = StudentQOEByQual_Details
        End If
        If frmDetailsForm = "Est_Act_VAAnalysis_Details" Then
            frmNewform = Est_Act_VAAnalysis_Details
        End If
        If frmDetailsForm = "L3VAStudentMappingInformation_Details" Then
            frmNewform = L3VAStudentMappingInformation_Details
        End If
        If frmDetailsForm = "UserDefinedFields_Details" Then
            frmNewform = UserDefinedFields_Details
        End If
        If frmDetailsForm = "SystemSettingFlag_Details" Then
            frmNewform = SystemSettingFlag_Details
        End If
        If frmDetailsForm = "SystemSettingValue_Details" Then
            frmNewform = SystemSettingValue_Details
        End If
        If frmDetailsForm = "QualificationCode_Details" Then
            frmNewform = QualificationCode_Details
        End If
        If frmDetailsForm = "SystemLicenceKey_Details" Then
            frmNewform = SystemLicenceKey_Details
        End If
        If frmDetailsForm = "AcademicYear_Details" Then
            frmNewform = AcademicYear_Details
        End If
        If frmDetailsForm = "L3VAAnalysisAllGrouping_Details" Then
            frmNewform = L3VAAnalysisAllGrouping_Details
        End If
        If frmDetailsForm = "CAQualType_Details" Then
            frmNewform = CAQualType_Details
        End If
        If frmDetailsForm = "KS5AimStudent_Details" Then
            frmNewform = KS5AimStudent_Details
        End If
        If frmDetailsForm = "QualificationCodeGrade_Details" Then
            frmNewform = QualificationCodeGrade_Details
        End If
        If frmDetailsForm = "CAQualTypeGrade_Details" Then
            frmNewform = CAQualTypeGrade_Details
        End If
        If frmDetailsForm = "CollegeGenericTarget_Details" Then
            frmNewform = CollegeGenericTarget_Details
        End If
        If frmDetailsForm = "EngMatImportData_Details" Then
            frmNewform = EngMatImportData_Details
        End If
        If frmDetailsForm = "EngMatEnrolment_Details" Then
            frmNewform = EngMatEnrolment_Details
        End If
        If frmDetailsForm = "EngMatStudentQOE_Details" Then
            frmNewform = EngMatStudentQOE_Details
        End If
        If frmDetailsForm = "EngMatStudentQOEByQualandGrade_Details" Then
            frmNewform = EngMatStudentQOEByQualandGrade_Details
        End If
        If frmDetailsForm = "EngMatInYearAnalysis_Details" Then
            frmNewform = EngMatInYearAnalysis_Details
        End If
        If frmDetailsForm = "EngMatDfE3YrAnalysis_Details" Then
            frmNewform = EngMatDfE3YrAnalysis_Details
        End If
        If frmDetailsForm = "EngMatInYearAnalysisEnrolment_Details" Then
            frmNewform = EngMatInYearAnalysisEnrolment_Details
        End If
        If frmDetailsForm = "InYear_Details" Then
            frmNewform = InYear_Details
        End If
        If frmDetailsForm = "EngMatKS5Pup_Details" Then
            frmNewform = EngMatKS5Pup_Details
        End If
        If frmDetailsForm = "EngMatStudent_Details" Then
            frmNewform = EngMatStudent_Details
        End If
        If frmDetailsForm = "UngradedQualifications_PointsGrades_Details" Then
            frmNewform = UngradedQualifications_PointsGrades_Details
        End If
        If frmDetailsForm = "EngMatProgressGrades_Details" Then
            frmNewform = EngMatProgressGrades_Details
        End If
        If frmDetailsForm = "EngMatBaseGrades_Details" Then
            frmNewform = EngMatBaseGrades_Details
        End If
        If frmDetailsForm = "EngMatInYear_Details" Then
            frmNewform = EngMatInYear_Details
        End If
        If frmDetailsForm = "KS5PupStudent_Details" Then
            frmNewform = KS5PupStudent_Details
        End If
        If frmDetailsForm = "GradingScheme_NoGrade_Details" Then
            frmNewform = GradingScheme_NoGrade_Details
        End If
        If frmDetailsForm = "InYearGradeSettings_Details" Then
            frmNewform = InYearGradeSettings_Details
        End If
        If frmDetailsForm = "GradingScheme_Ofqual_Details" Then
            frmNewform = GradingScheme_Ofqual_Details
        End If
        If frmDetailsForm = "LearningAim_Details" Then
            frmNewform = LearningAim_Details
        End If
        If frmDetailsForm = "VAMapping_Details" Then
            frmNewform = VAMapping_Details
        End If
        If frmDetailsForm = "Home_Details" Then
            frmNewform = Home_Details
        End If
        If frmDetailsForm = "InYearGradeEffort_Details" Then
            frmNewform = InYearGradeEffort_Details
        End If
        If frmDetailsForm = "DeltaCategory_Details" Then
            frmNewform = DeltaCategory_Details
        End If
        If frmDetailsForm = "DeltaCategoryBanding_Details" Then
            frmNewform = DeltaCategoryBanding_Details
        End If
        If frmDetailsForm = "DeltaAcYrWeek1StartDate_Details" Then
            frmNewform = DeltaAcYrWeek1StartDate_Details
        End If
        If frmDetailsForm = "DeltaImportData_Details" Then
            frmNewform = DeltaImportData_Details
        End If
        If frmDetailsForm = "DeltaStudentInformationFlagDefinition_Details" Then
            frmNewform = DeltaStudentInformationFlagDefinition_Details
        End If
        If frmDetailsForm = "CombinedImportData_Details" Then
            frmNewform = CombinedImportData_Details
        End If
        If frmDetailsForm = "JobSchedule_Details" Then
            frmNewform = JobSchedule_Details
        End If
        If frmDetailsForm = "OGPErrorLog_Details" Then
            frmNewform = OGPErrorLog_Details
        End If
        If frmDetailsForm = "VAMapping_Details_Qualification_Details" Then
            frmNewform = VAMapping_Details_Qualification_Details
        End If
        If frmDetailsForm = "PermissionGroup_Details" Then
            frmNewform = PermissionGroup_Details
        End If

        'disable parent form
        frmParentForm.Enabled = False


        ' This makes the details form a child window of Main, so the Location set below is
        ' measured from Main's client area, not the screen. Reparent before positioning and
        ' showing.
        Try
            SetParent(frmNewform.Handle, Main.Handle)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            ' No user32 here (Mono off Windows): the details form opens as a window of its own.
        End Try

        'activate child form
        frmNewform.Activate()

        ' This is Main's outer width minus client width, i.e. the combined left and right frame.
        Dim intSummaryTitleBarAtTopOnMdiForm As Integer
        ' This is Main's outer height minus client height: title bar plus frame.
        Dim intSummaryTitleBarBelowFavouritesBarOnMdiForm As Integer
        Dim intWidthOnMdiForm As Integer 'gap increases as go down the MDI form, width of details form will be determined by width at this point 
        Dim intHeightOnMdiForm As Integer 'gap increases as go right of the MDI form
        'top left pixel
        intSummaryTitleBarAtTopOnMdiForm = Main.Width - Main.ClientSize.Width
        intSummaryTitleBarBelowFavouritesBarOnMdiForm = Main.Height - Main.ClientSize.Height
        'calculate new position for the form
        intWidthOnMdiForm = CInt(Math.Round((Main.Width - intSummaryTitleBarAtTopOnMdiForm - frmNewform.Width) / 2, 0))
        intHeightOnMdiForm = CInt(Math.Round((Main.Height - intSummaryTitleBarBelowFavouritesBarOnMdiForm - frmNewform.Height) / 2, 0))
        ' A details form larger than Main's client area would give a negative offset. The minimums
        ' keep its top left at least 30,45 inside Main.
        If intWidthOnMdiForm < 30 Then
            intWidthOnMdiForm = 30
        End If
        If intHeightOnMdiForm < 45 Then
            intHeightOnMdiForm = 45
        End If
        'set the forms new start position
        frmNewform.StartPosition = FormStartPosition.Manual
        ' This Location is kept only because StartPosition is Manual. Otherwise Show applies the
        ' default placement.
        frmNewform.Location = New System.Drawing.Point(intWidthOnMdiForm, intHeightOnMdiForm)
        'show child form
        frmNewform.Show()
        'bring form to front (only seems to work activates and shows form)
        frmNewform.BringToFront()
    End Sub

    ''' <summary>
    ''' Returns True when any open form's Name contains strformname, so "Student_Details" also
    ''' matches "EngMatStudent_Details". When True, a balloon tooltip is attached to btn and appears
    ''' when the pointer rests on it. Any exception is swallowed and the result found so far is
    ''' returned.
    ''' </summary>
    Public Function IsDetailsFormOpen(ByVal strformname As String, ByVal btn As Button) As Boolean
        'assume not open
        IsDetailsFormOpen = False

        Try
            Dim Loopcount As Integer = 0
            For Loopcount = 0 To System.Windows.Forms.Application.OpenForms.Count - 1
                'looking for the form name inside the other form names as details forms have a number of optional extra bits in them
                If System.Windows.Forms.Application.OpenForms.Item(Loopcount).Name.Contains(strformname) Then
                    'form is present
                    IsDetailsFormOpen = True

                End If
            Next

            If IsDetailsFormOpen = True Then
                ' One ToolTip is created on the first call that finds the form open and reused after.
                Static t As New ToolTip()
                t.ToolTipTitle = "Cannot Open Form"
                t.UseFading = True
                t.UseAnimation = True
                t.IsBalloon = True
                t.ShowAlways = True
                ' Delays are in milliseconds. It stays 2.5 s, appears at once, and waits 0.5 s
                ' between reshows.
                t.AutoPopDelay = 2500
                t.InitialDelay = 0
                t.ReshowDelay = 500
                t.IsBalloon = True
                ' Set up the ToolTip text for the Object.
                t.SetToolTip(btn, strformname & " is already open.  Close this details form first.")
            End If

        Catch ex As Exception

        End Try
    End Function

End Module
