''' <summary>
''' Fills five text boxes with fixed explanatory text about the progress measures as soon as the
''' form is constructed, and re-enables the Home form when this form goes away. The constructor
''' calls showInfo, and both the Cancel button and the Closing handler set Home.Enabled back to
''' True. Every handler catches its own exceptions and passes the message and stack trace to
''' ErrMsgbox.Show instead of letting them propagate.
''' </summary>
Public Class Home_Details

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Try
            ' showInfo has to run after InitializeComponent, because the text boxes it writes to
            ' only exist once the designer code has created them.
            showInfo()
        Catch ex As Exception
            ' A failure while filling the text is reported but not rethrown, so the form is still
            ' constructed, possibly with some boxes left empty.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub showInfo()
        ' Chr(13) + Chr(10) is a carriage return and line feed pair, so each sentence ends up on
        ' its own line of the box's text. The trailing underscores continue the single string
        ' expression across the source lines.
        txtVA.Text = "Value Added (VA or L3VA) is the measure of progress which uses the student Quals on Entry (QOE) score." + Chr(13) + Chr(10) + _
         "The DfE have determined a correlation between QOE and outcome for some Level 3 Qualifications (A Level, AS Level and Applied General qualifications)" + Chr(13) + Chr(10) + _
         "Therefore an Expected Grade for each enrolment can be calculated using the QOE scores using the latest available national data." + Chr(13) + Chr(10) + _
         "The Value Added progress is then calculated as the difference between this expected grade and the actual grade attained." + Chr(13) + Chr(10) + _
         "(APPG - Applied General)"

        ' Turning off the border makes the text box look like a plain block of text rather than an
        ' input field. The same is done for each box below.
        txtVA.BorderStyle = BorderStyle.None

        txtCA.Text = "Completion / Attainment (CA) is a measure of progress for Level 2 and some Level 3 qualifications not included in VA which do not use student Quals on Entry (QOE) score." + Chr(13) + Chr(10) + _
            "For these qualifications, the DfE has determined no correlation between QOE and outcome. " + Chr(13) + Chr(10) + _
            "Therefore a single average attainment grade is determined for each Learning Aim from the latest available national data and this is used as the expected grade for each enrolment." + Chr(13) + Chr(10) + _
            "The progress measure is calculated as the difference between this expected grade and the actual grade attained." + Chr(13) + Chr(10) + _
            "(CATC - Completion / Attainment Tech Cert; CATL - Completion / Attainment Tech Level; L2Ot - Completion / Attainment Level 2 Quals other than Tech Certs)"

        txtCA.BorderStyle = BorderStyle.None

        txtCohort.Text = "In order to track In-Year progress for all qualifications, 3 additional cohorts have been created within OneGrade to measure progress." + Chr(13) + Chr(10) + _
          "Pass Only - These are qualifications specified by ofqual that are graded as either Pass or Fail and are not specifed as CA or L3VA qualifications by the DfE." + Chr(13) + Chr(10) + _
          "Ofqual Graded - These are graded qualifications as specifed by ofqual and are not specified as CA or L3VA qualifications by the DfE." + Chr(13) + Chr(10) + _
          "NoGrade - These are qualifications that have no grading scheme specified by ofqual and are not specified as CA or L3VA qualifications by the DfE."

        txtCohort.BorderStyle = BorderStyle.None

        txtQOE.Text = "Quals on Entry (QOE) are the qualifications that a student has attained in the academic year(s) prior to enrolment on a learning aim." + Chr(13) + Chr(10) + _
            "These qualifications are obtained by the college either directly from the students or via the PLR (Personal Learning Record)."

        txtQOE.BorderStyle = BorderStyle.None

        txtEM.Text = "English / Maths progress (EM) is a measure of progress for students enrolled on English or Maths qualifications at college." + Chr(13) + Chr(10) + _
            "Progress is measured as the difference between the student starting point (the best grade at the highest level) and outcome (the final grade for the qualification enrolled on)."

        txtEM.BorderStyle = BorderStyle.None

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' Home is re-enabled before Close is called. Closing then sets it again through the
            ' handler below, which repeats the same assignment.
            Home.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' This handler runs on every close, including the window's own close button. Home is therefore
    ''' re-enabled even when Cancel is not used.
    ''' </summary>
    Private Sub ImportData_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Home.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

End Class
