' Builds column specifications for a set of grade, grading-scheme, points and learning-aim data
' sources as nested string lists, with one inner list per column in display order. Each public
' read-only property is a getter that calls a matching private builder, with no caching. The
' builders shown construct a new outer list and new inner lists on every call, so a caller can
' change what it receives without affecting later reads. Each builder first creates an exact
' number of empty inner lists, then fills each one by index with five strings in a fixed order:
' name, width, type name, heading and a visibility flag. The number of lists created and the
' highest index filled must agree, and row 0 of every builder shown is a hidden ID column with
' width 1.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports ValnoRa



Partial Public Class DataSourceColumnSpecification

   ' ---------------------------------------------------------------------------
   ' Column Specification for : vInYear
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property vInYearColumnList As List(Of List(Of String))
      Get
         ' Delegates to the builder on every read, so repeated reads return distinct lists, and a
         ' caller that reads this inside a loop rebuilds all 63 column rows each time.
         Return vInYearColumnArrayList()
      End Get
   End Property

   ''' <summary>
   ''' Builds the 63-row layout in four parts. Row 0 is the hidden ID, rows 1–10 are student and
   ''' course fields, rows 11–58 are twelve blocks of four per-point columns, and rows 59–62 are
   ''' hidden key columns. 1 + 10 + 48 + 4 = 63, which is exactly the number the loop below creates.
   ''' </summary>
   Private Function vInYearColumnArrayList() As List(Of List(Of String))

      Dim result As New List(Of List(Of String))

      ' The loop bounds are inclusive, so 0 To 62 yields 63 empty inner lists. Each result(n)
      ' below needs row n to exist already. Adding a column means raising this bound as well, or
      ' result(63) throws ArgumentOutOfRangeException. Raising the bound without filling the new
      ' row leaves an empty inner list with no name, width or type.
      For vColumnCount = 0 To 62
         result.Add(New List(Of String))
      Next


      ' 0: Column name
      ' 1: Column width
      ' 2: Column Type
      ' 3: Column Heading
      ' 4: Visible?

      result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")


      ' Each row gets exactly five Add calls in the order the legend above gives, so field k of a
      ' column is always inner(k). Widths are stored as text like every other field because the
      ' whole row is one List(Of String). The type field is a lower-case framework type name such
      ' as system.string, not a Type object.
      result(1).Add("AcademicYearID") : result(1).Add("20") : result(1).Add("system.string") : result(1).Add("Academic Year ID") : result(1).Add("True")
      result(2).Add("StudentRef") : result(2).Add("20") : result(2).Add("system.string") : result(2).Add("Student Ref") : result(2).Add("True")
      result(3).Add("Surname") : result(3).Add("40") : result(3).Add("system.string") : result(3).Add("Surname") : result(3).Add("True")
      result(4).Add("Forenames") : result(4).Add("40") : result(4).Add("system.string") : result(4).Add("Forenames") : result(4).Add("True")
      result(5).Add("Gender") : result(5).Add("20") : result(5).Add("system.string") : result(5).Add("Gender") : result(5).Add("True")
      ' DOB is the only date column in this spec and uses the type string system.datetime. The
      ' identity columns around it are all system.string.
      result(6).Add("DOB") : result(6).Add("40") : result(6).Add("system.datetime") : result(6).Add("Date of Birth") : result(6).Add("True")
      result(7).Add("CourseCode") : result(7).Add("30") : result(7).Add("system.string") : result(7).Add("Course Code") : result(7).Add("True")
      result(8).Add("CourseTitle") : result(8).Add("40") : result(8).Add("system.string") : result(8).Add("Course Title") : result(8).Add("True")
      ' CompletionID is typed system.int32 even though it sits among string columns, so anything
      ' that converts values by this type name treats it as a number.
      result(9).Add("CompletionID") : result(9).Add("20") : result(9).Add("system.int32") : result(9).Add("Compl etion") : result(9).Add("True")
      ' PersonalTargetGrade closes the fixed student and course block, and the per-point blocks
      ' start at the next row, 11.
      result(10).Add("PersonalTargetGrade") : result(10).Add("20") : result(10).Add("system.string") : result(10).Add("Personal Target Grade") : result(10).Add("True")

      ' Each assessment point n takes four consecutive rows starting at 11 + 4 × (n − 1), in the
      ' order Grade, GradeValid, Notes, Updated. For example, Point5 starts at 11 + 16 = 27, and
      ' Point12 starts at 11 + 44 = 55 and ends at 58. All four rows in a block are system.string
      ' with width 20, so the validity and updated flags are carried as text rather than booleans.
      result(11).Add("Point1_Grade") : result(11).Add("20") : result(11).Add("system.string") : result(11).Add("Point1 Grade") : result(11).Add("True")
      result(12).Add("Point1_GradeValid") : result(12).Add("20") : result(12).Add("system.string") : result(12).Add("Point1 Grade Valid?") : result(12).Add("True")
      result(13).Add("Point1_Notes") : result(13).Add("20") : result(13).Add("system.string") : result(13).Add("Point1 Notes") : result(13).Add("True")
      result(14).Add("Point1_Updated") : result(14).Add("20") : result(14).Add("system.string") : result(14).Add("Point1 Updated?") : result(14).Add("True")

      result(15).Add("Point2_Grade") : result(15).Add("20") : result(15).Add("system.string") : result(15).Add("Point2 Grade") : result(15).Add("True")
      result(16).Add("Point2_GradeValid") : result(16).Add("20") : result(16).Add("system.string") : result(16).Add("Point2 Grade Valid?") : result(16).Add("True")
      result(17).Add("Point2_Notes") : result(17).Add("20") : result(17).Add("system.string") : result(17).Add("Point2 Notes") : result(17).Add("True")
      result(18).Add("Point2_Updated") : result(18).Add("20") : result(18).Add("system.string") : result(18).Add("Point2 Updated?") : result(18).Add("True")

      result(19).Add("Point3_Grade") : result(19).Add("20") : result(19).Add("system.string") : result(19).Add("Point3 Grade") : result(19).Add("True")
      result(20).Add("Point3_GradeValid") : result(20).Add("20") : result(20).Add("system.string") : result(20).Add("Point3 Grade Valid?") : result(20).Add("True")
      result(21).Add("Point3_Notes") : result(21).Add("20") : result(21).Add("system.string") : result(21).Add("Point3 Notes") : result(21).Add("True")
      result(22).Add("Point3_Updated") : result(22).Add("20") : result(22).Add("system.string") : result(22).Add("Point3 Updated?") : result(22).Add("True")

      result(23).Add("Point4_Grade") : result(23).Add("20") : result(23).Add("system.string") : result(23).Add("Point4 Grade") : result(23).Add("True")
      result(24).Add("Point4_GradeValid") : result(24).Add("20") : result(24).Add("system.string") : result(24).Add("Point4 Grade Valid?") : result(24).Add("True")
      result(25).Add("Point4_Notes") : result(25).Add("20") : result(25).Add("system.string") : result(25).Add("Point4 Notes") : result(25).Add("True")
      result(26).Add("Point4_Updated") : result(26).Add("20") : result(26).Add("system.string") : result(26).Add("Point4 Updated?") : result(26).Add("True")

      result(27).Add("Point5_Grade") : result(27).Add("20") : result(27).Add("system.string") : result(27).Add("Point5 Grade") : result(27).Add("True")
      result(28).Add("Point5_GradeValid") : result(28).Add("20") : result(28).Add("system.string") : result(28).Add("Point5 Grade Valid?") : result(28).Add("True")
      result(29).Add("Point5_Notes") : result(29).Add("20") : result(29).Add("system.string") : result(29).Add("Point5 Notes") : result(29).Add("True")
      result(30).Add("Point5_Updated") : result(30).Add("20") : result(30).Add("system.string") : result(30).Add("Point5 Updated?") : result(30).Add("True")

      result(31).Add("Point6_Grade") : result(31).Add("20") : result(31).Add("system.string") : result(31).Add("Point6 Grade") : result(31).Add("True")
      result(32).Add("Point6_GradeValid") : result(32).Add("20") : result(32).Add("system.string") : result(32).Add("Point6 Grade Valid?") : result(32).Add("True")
      result(33).Add("Point6_Notes") : result(33).Add("20") : result(33).Add("system.string") : result(33).Add("Point6 Notes") : result(33).Add("True")
      result(34).Add("Point6_Updated") : result(34).Add("20") : result(34).Add("system.string") : result(34).Add("Point6 Updated?") : result(34).Add("True")

      result(35).Add("Point7_Grade") : result(35).Add("20") : result(35).Add("system.string") : result(35).Add("Point7 Grade") : result(35).Add("True")
      result(36).Add("Point7_GradeValid") : result(36).Add("20") : result(36).Add("system.string") : result(36).Add("Point7 Grade Valid?") : result(36).Add("True")
      result(37).Add("Point7_Notes") : result(37).Add("20") : result(37).Add("system.string") : result(37).Add("Point7 Notes") : result(37).Add("True")
      result(38).Add("Point7_Updated") : result(38).Add("20") : result(38).Add("system.string") : result(38).Add("Point7 Updated?") : result(38).Add("True")

      result(39).Add("Point8_Grade") : result(39).Add("20") : result(39).Add("system.string") : result(39).Add("Point8 Grade") : result(39).Add("True")
      result(40).Add("Point8_GradeValid") : result(40).Add("20") : result(40).Add("system.string") : result(40).Add("Point8 Grade Valid?") : result(40).Add("True")
      result(41).Add("Point8_Notes") : result(41).Add("20") : result(41).Add("system.string") : result(41).Add("Point8 Notes") : result(41).Add("True")
      result(42).Add("Point8_Updated") : result(42).Add("20") : result(42).Add("system.string") : result(42).Add("Point8 Updated?") : result(42).Add("True")

      result(43).Add("Point9_Grade") : result(43).Add("20") : result(43).Add("system.string") : result(43).Add("Point9 Grade") : result(43).Add("True")
      result(44).Add("Point9_GradeValid") : result(44).Add("20") : result(44).Add("system.string") : result(44).Add("Point9 Grade Valid?") : result(44).Add("True")
      result(45).Add("Point9_Notes") : result(45).Add("20") : result(45).Add("system.string") : result(45).Add("Point9 Notes") : result(45).Add("True")
      result(46).Add("Point9_Updated") : result(46).Add("20") : result(46).Add("system.string") : result(46).Add("Point9 Updated?") : result(46).Add("True")

      result(47).Add("Point10_Grade") : result(47).Add("20") : result(47).Add("system.string") : result(47).Add("Point10 Grade") : result(47).Add("True")
      result(48).Add("Point10_GradeValid") : result(48).Add("20") : result(48).Add("system.string") : result(48).Add("Point10 Grade Valid?") : result(48).Add("True")
      result(49).Add("Point10_Notes") : result(49).Add("20") : result(49).Add("system.string") : result(49).Add("Point10 Notes") : result(49).Add("True")
      result(50).Add("Point10_Updated") : result(50).Add("20") : result(50).Add("system.string") : result(50).Add("Point10 Updated?") : result(50).Add("True")

      result(51).Add("Point11_Grade") : result(51).Add("20") : result(51).Add("system.string") : result(51).Add("Point11 Grade") : result(51).Add("True")
      result(52).Add("Point11_GradeValid") : result(52).Add("20") : result(52).Add("system.string") : result(52).Add("Point11 Grade Valid?") : result(52).Add("True")
      result(53).Add("Point11_Notes") : result(53).Add("20") : result(53).Add("system.string") : result(53).Add("Point11 Notes") : result(53).Add("True")
      result(54).Add("Point11_Updated") : result(54).Add("20") : result(54).Add("system.string") : result(54).Add("Point11 Updated?") : result(54).Add("True")

      result(55).Add("Point12_Grade") : result(55).Add("20") : result(55).Add("system.string") : result(55).Add("Point12 Grade") : result(55).Add("True")
      result(56).Add("Point12_GradeValid") : result(56).Add("20") : result(56).Add("system.string") : result(56).Add("Point12 Grade Valid?") : result(56).Add("True")
      result(57).Add("Point12_Notes") : result(57).Add("20") : result(57).Add("system.string") : result(57).Add("Point12 Notes") : result(57).Add("True")
      result(58).Add("Point12_Updated") : result(58).Add("20") : result(58).Add("system.string") : result(58).Add("Point12 Updated?") : result(58).Add("True")


      ' Rows 59–62 have the visibility flag False, so they are in the specification but marked not
      ' to be shown. QualificationID is the only int32 among them.
      result(59).Add("QualificationID") : result(59).Add("20") : result(59).Add("system.int32") : result(59).Add("QualificationID") : result(59).Add("False")
      result(60).Add("CA_LearningAimRef") : result(60).Add("20") : result(60).Add("system.string") : result(60).Add("CA_LearningAimRef") : result(60).Add("False")
      result(61).Add("VAType") : result(61).Add("20") : result(61).Add("system.string") : result(61).Add("VAType") : result(61).Add("False")
      result(62).Add("LearningAimRef") : result(62).Add("20") : result(62).Add("system.string") : result(62).Add("LearningAimRef") : result(62).Add("False")

      ' The caller receives this freshly built list, and nothing here keeps a reference to it.
      Return result

   End Function


   ' ---------------------------------------------------------------------------
   ' Column Specification for : vInYear_AvailableGrades
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property vInYear_AvailableGradesColumnList As List(Of List(Of String))
      Get
         ' Uses the same delegation as the other properties, so each read builds a new 10-row
         ' list.
         Return vInYear_AvailableGradesColumnArrayList()
      End Get
   End Property

   ''' <summary>
   ''' Builds 10 rows: a hidden ID, five visible grade and points columns, then four hidden numeric
   ''' and reference columns.
   ''' </summary>
   Private Function vInYear_AvailableGradesColumnArrayList() As List(Of List(Of String))

      Dim result As New List(Of List(Of String))

      ' 0 To 9 creates 10 rows, which matches indices 0–9 filled below.
      For vColumnCount = 0 To 9
         result.Add(New List(Of String))
      Next


      ' 0: Column name
      ' 1: Column width
      ' 2: Column Type
      ' 3: Column Heading
      ' 4: Visible?

      result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")

      ' Grade and its two alternative spellings are visible text columns. The two points columns
      ' that follow use system.decimal, so they can hold fractional point values.
      result(1).Add("Grade") : result(1).Add("20") : result(1).Add("system.string") : result(1).Add("Grade") : result(1).Add("True")
      result(2).Add("AltGrade") : result(2).Add("20") : result(2).Add("system.string") : result(2).Add("Alt Grade") : result(2).Add("True")
      result(3).Add("AltGrade2") : result(3).Add("20") : result(3).Add("system.string") : result(3).Add("Alt Grade2") : result(3).Add("True")
      result(4).Add("Points") : result(4).Add("20") : result(4).Add("system.decimal") : result(4).Add("Points") : result(4).Add("True")
      result(5).Add("CAL2Points") : result(5).Add("20") : result(5).Add("system.decimal") : result(5).Add("CA L2 Points") : result(5).Add("True")
      ' GradeNo is hidden even though its width is 40. Width and visibility are separate fields,
      ' so a hidden column can still carry a width.
      result(6).Add("GradeNo") : result(6).Add("40") : result(6).Add("system.int32") : result(6).Add("GradeNo") : result(6).Add("False")

      ' Rows 7–9 are hidden identifiers. Together with ID and GradeNo, five of the ten rows in
      ' this spec are hidden.
      result(7).Add("CA_QualTypeID") : result(7).Add("30") : result(7).Add("system.int32") : result(7).Add("CA_QualTypeID") : result(7).Add("False")
      result(8).Add("QualificationID") : result(8).Add("40") : result(8).Add("system.int32") : result(8).Add("QualificationID") : result(8).Add("False")
      result(9).Add("CA_LearningAimRef") : result(9).Add("20") : result(9).Add("system.string") : result(9).Add("CA_LearningAimRef") : result(9).Add("False")
      ' The list is returned right after the last row with no separator row, so its Count is 10.
      Return result

   End Function

   ' ---------------------------------------------------------------------------
   ' Column Specification for : InYearGradeEffort
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property InYearGradeEffortColumnList As List(Of List(Of String))
      Get
         ' Delegates to the builder, so each read yields a new 4-row list.
         Return InYearGradeEffortColumnArrayList()
      End Get
   End Property

   ''' <summary>
   ''' Builds a four-row lookup spec: a hidden ID, a wide description, an integer sort order and a
   ''' boolean obsolete flag.
   ''' </summary>
   Private Function InYearGradeEffortColumnArrayList() As List(Of List(Of String))

      Dim result As New List(Of List(Of String))

      ' 0 To 3 gives four rows, indices 0–3.
      For vColumnCount = 0 To 3
         result.Add(New List(Of String))
      Next


      ' 0: Column name
      ' 1: Column width
      ' 2: Column Type
      ' 3: Column Heading
      ' 4: Visible?

      result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")

      ' Description has width 100, five times the 20 used for OrderBy and Obsolete, which makes it
      ' the widest column in this spec.
      result(1).Add("Description") : result(1).Add("100") : result(1).Add("system.string") : result(1).Add("Description") : result(1).Add("True")
      result(2).Add("OrderBy") : result(2).Add("20") : result(2).Add("system.int32") : result(2).Add("Order By") : result(2).Add("True")
      ' Obsolete is typed system.boolean, unlike the text flags such as the Updated columns of the
      ' vInYear spec.
      result(3).Add("Obsolete") : result(3).Add("20") : result(3).Add("system.boolean") : result(3).Add("Obsolete") : result(3).Add("True")

      Return result

   End Function


   ''' <summary>
   ''' The getter delegates to the builder and returns its result uncached, so every read rebuilds
   ''' the 11 rows.
   ''' </summary>
   Public ReadOnly Property vStudentEntryLearningAimPointsColumnList As List(Of List(Of String))
      Get
         Return vStudentEntryLearningAimPointsColumnArrayList()
      End Get
   End Property

	''' <summary>
	''' Uses a collection initializer instead of a counting loop. The eleven New List(Of String)
	''' entries create rows 0–10, so the number of entries, not a loop bound, must match the highest
	''' index filled.
	''' </summary>
	Private Function vStudentEntryLearningAimPointsColumnArrayList() As List(Of List(Of String))

		Dim result As New List(Of List(Of String)) From
		{
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String),
			New List(Of String)
		}


		' 0: Column name
		' 1: Column width
		' 2: Column Type
		' 3: Column Heading
		' 4: Visible?

		result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")

		' These identity columns are narrower (15 and 30) than the 20 and 40 used for the same
		' names in the vInYear spec. Widths belong to each data source and are not shared between
		' specs.
		result(1).Add("AcademicYearID") : result(1).Add("15") : result(1).Add("system.string") : result(1).Add("Academic Year ID") : result(1).Add("True")
		result(2).Add("StudentRef") : result(2).Add("15") : result(2).Add("system.string") : result(2).Add("Student Ref") : result(2).Add("True")
		result(3).Add("Surname") : result(3).Add("30") : result(3).Add("system.string") : result(3).Add("Surname") : result(3).Add("True")
		result(4).Add("Forenames") : result(4).Add("30") : result(4).Add("system.string") : result(4).Add("Forenames") : result(4).Add("True")
		result(5).Add("DOB") : result(5).Add("30") : result(5).Add("system.datetime") : result(5).Add("Date of Birth") : result(5).Add("True")

		' Two decimal points totals follow. One is limited by its name to GCSE entries and the
		' other covers all entries, and both are visible.
		result(6).Add("QOEPointsGCSEOnly") : result(6).Add("30") : result(6).Add("system.decimal") : result(6).Add("QOEPointsGCSEOnly") : result(6).Add("True")
		result(7).Add("QOEPointsAll") : result(7).Add("30") : result(7).Add("system.decimal") : result(7).Add("QOEPointsAll") : result(7).Add("True")
		' QOEPointsUpdated and QOEAvgUpdated are separate booleans. Their headings separate a
		' manual edit in the GUI from an automatic average-points update, so a row can record
		' either, both or neither.
		result(8).Add("QOEPointsUpdated") : result(8).Add("30") : result(8).Add("system.boolean") : result(8).Add("Updated manually in GUI") : result(8).Add("True")
		result(9).Add("QOEAvgUpdated") : result(9).Add("30") : result(9).Add("system.boolean") : result(9).Add("Updated automatically with Avg Points") : result(9).Add("True")
		' CountOfMappedQOE is the last row, index 10, which is the eleventh initializer entry.
		result(10).Add("CountOfMappedQOE") : result(10).Add("30") : result(10).Add("system.int32") : result(10).Add("Count of Mapped QOE") : result(10).Add("True")

		Return result

	End Function


	' ---------------------------------------------------------------------------
	' Column Specification for : UnGradedQualifications_PointsGrades
	' ---------------------------------------------------------------------------

	Public ReadOnly Property UnGradedQualifications_PointsGradesColumnList As List(Of List(Of String))
		Get
			' Delegates to the builder, so each read yields a new 8-row list.
			Return UnGradedQualifications_PointsGradesColumnArrayList()
		End Get
	End Property

	''' <summary>
	''' Builds 8 rows: a hidden ID, Grade, decimal Points, integer GradeNo, then four boolean flags.
	''' </summary>
	Private Function UnGradedQualifications_PointsGradesColumnArrayList() As List(Of List(Of String))

		' The eight initializer entries create rows 0–7.
		Dim result As New List(Of List(Of String)) From
			{
				New List(Of String),
				New List(Of String),
				New List(Of String),
				New List(Of String),
				New List(Of String),
				New List(Of String),
				New List(Of String),
				New List(Of String)
			}


		' 0: Column name
		' 1: Column width
		' 2: Column Type
		' 3: Column Heading
		' 4: Visible?

		result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")

		' Every visible column in this spec has width 50, so all of them get the same display
		' width.
		result(1).Add("Grade") : result(1).Add("50") : result(1).Add("system.string") : result(1).Add("Grade") : result(1).Add("True")
		result(2).Add("Points") : result(2).Add("50") : result(2).Add("system.decimal") : result(2).Add("Points") : result(2).Add("True")
		result(3).Add("GradeNo") : result(3).Add("50") : result(3).Add("system.int32") : result(3).Add("GradeNo") : result(3).Add("True")
		' DefaultGrade and InflatedGrade are separate booleans with the headings Default Target
		' Grade and Default Target Inflated Grade.
		result(4).Add("DefaultGrade") : result(4).Add("50") : result(4).Add("system.boolean") : result(4).Add("Default Target Grade") : result(4).Add("True")
		result(5).Add("InflatedGrade") : result(5).Add("50") : result(5).Add("system.boolean") : result(5).Add("Default Target Inflated Grade") : result(5).Add("True")
		result(6).Add("ViewOnWebsite") : result(6).Add("50") : result(6).Add("system.boolean") : result(6).Add("View On Website") : result(6).Add("True")
		result(7).Add("Obsolete") : result(7).Add("50") : result(7).Add("system.boolean") : result(7).Add("Obsolete") : result(7).Add("True")

		Return result

	End Function

   ' ---------------------------------------------------------------------------
   ' Column Specification for : GradingScheme_NoGrade
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property GradingScheme_NoGradeColumnList As List(Of List(Of String))
      Get
         ' Delegates to the builder, so each read builds a new 7-row list.
         Return GradingScheme_NoGradeColumnArrayList()
      End Get
   End Property

   ''' <summary>
   ''' Builds 7 rows: a hidden ID, Description, Grade, Points, GradeNo and two boolean flags.
   ''' </summary>
   Private Function GradingScheme_NoGradeColumnArrayList() As List(Of List(Of String))

      ' The seven initializer entries create rows 0–6.
      Dim result As New List(Of List(Of String)) From
         {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
         }


      ' 0: Column name
      ' 1: Column width
      ' 2: Column Type
      ' 3: Column Heading
      ' 4: Visible?

      result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")
      result(1).Add("Description") : result(1).Add("100") : result(1).Add("system.string") : result(1).Add("Description") : result(1).Add("True")
      result(2).Add("Grade") : result(2).Add("50") : result(2).Add("system.string") : result(2).Add("Grade") : result(2).Add("True")
      result(3).Add("Points") : result(3).Add("50") : result(3).Add("system.decimal") : result(3).Add("Points") : result(3).Add("True")
      result(4).Add("GradeNo") : result(4).Add("50") : result(4).Add("system.int32") : result(4).Add("GradeNo") : result(4).Add("True")
      ' This boolean is named DefaultTarget here but DefaultGrade in the ungraded-qualifications
      ' spec, while both have the heading Default Target Grade. Code that looks a column up by
      ' name must use the name for this source.
      result(5).Add("DefaultTarget") : result(5).Add("50") : result(5).Add("system.boolean") : result(5).Add("Default Target Grade") : result(5).Add("True")
      result(6).Add("Obsolete") : result(6).Add("50") : result(6).Add("system.boolean") : result(6).Add("Obsolete") : result(6).Add("True")
      Return result

   End Function


   ' ---------------------------------------------------------------------------
   ' Column Specification for : GradingScheme_Ofqual
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property GradingScheme_OfqualColumnList As List(Of List(Of String))
      Get
         ' Delegates to the builder, so each read yields a new 8-row list.
         Return GradingScheme_OfqualColumnArrayList()
      End Get
   End Property

   ''' <summary>
   ''' Builds 8 rows: a hidden ID, the scheme name, Grade, Points, GradeNo and three alternative
   ''' grades.
   ''' </summary>
   Private Function GradingScheme_OfqualColumnArrayList() As List(Of List(Of String))

      ' The eight initializer entries create rows 0–7.
      Dim result As New List(Of List(Of String)) From
         {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
         }


      ' 0: Column name
      ' 1: Column width
      ' 2: Column Type
      ' 3: Column Heading
      ' 4: Visible?

      result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")
      ' OfqualGradingScheme is the widest column here at 100, the same width as Description in the
      ' no-grade scheme.
      result(1).Add("OfqualGradingScheme") : result(1).Add("100") : result(1).Add("system.string") : result(1).Add("OfqualGradingScheme") : result(1).Add("True")
      result(2).Add("Grade") : result(2).Add("50") : result(2).Add("system.string") : result(2).Add("Grade") : result(2).Add("True")
      result(3).Add("Points") : result(3).Add("50") : result(3).Add("system.decimal") : result(3).Add("Points") : result(3).Add("True")
      result(4).Add("GradeNo") : result(4).Add("50") : result(4).Add("system.int32") : result(4).Add("GradeNo") : result(4).Add("True")
      ' Three alternative grades numbered 1–3 follow. The available-grades spec names its two as
      ' AltGrade and AltGrade2, so similar columns have different names across sources.
      result(5).Add("AltGrade1") : result(5).Add("50") : result(5).Add("system.string") : result(5).Add("Alt Grade 1") : result(5).Add("True")
      result(6).Add("AltGrade2") : result(6).Add("50") : result(6).Add("system.string") : result(6).Add("Alt Grade 2") : result(6).Add("True")
      result(7).Add("AltGrade3") : result(7).Add("50") : result(7).Add("system.string") : result(7).Add("Alt Grade 3") : result(7).Add("True")

      Return result

   End Function


	' ---------------------------------------------------------------------------
	' Column Specification for : EntryPointsGrades
	' ---------------------------------------------------------------------------

	Public ReadOnly Property EntryPointsGradesColumnList As List(Of List(Of String))
		Get
			' Delegates to the builder, so each read yields a new 3-row list.
			Return EntryPointsGradesColumnArrayList()
		End Get
	End Property

	Private Function EntryPointsGradesColumnArrayList() As List(Of List(Of String))

		' The three entries create rows 0–2, making this the smallest spec in the class: a hidden
		' ID plus Grade and Points.
		Dim result As New List(Of List(Of String)) From
			{
				New List(Of String),
				New List(Of String),
				New List(Of String)
			}


		' 0: Column name
		' 1: Column width
		' 2: Column Type
		' 3: Column Heading
		' 4: Visible?

		result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")

		result(1).Add("Grade") : result(1).Add("50") : result(1).Add("system.string") : result(1).Add("Grade") : result(1).Add("True")
		result(2).Add("Points") : result(2).Add("50") : result(2).Add("system.decimal") : result(2).Add("Points") : result(2).Add("True")

		Return result

	End Function

   ' ---------------------------------------------------------------------------
   ' Column Specification for : vLearningAimReferenceData
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property vLearningAimReferenceDataColumnList As List(Of List(Of String))
      Get
         ' Delegates to the builder, so each read builds all 27 rows.
         Return vLearningAimReferenceDataColumnArrayList()
      End Get
   End Property

   ''' <summary>
   ''' Builds the 27-row learning-aim reference spec, in which every column except ID is visible.
   ''' </summary>
   Private Function vLearningAimReferenceDataColumnArrayList() As List(Of List(Of String))

      Dim result As New List(Of List(Of String))

      ' 0 To 26 gives 27 rows, and indices 0–26 are all filled below with no gaps.
      For vColumnCount = 0 To 26
         result.Add(New List(Of String))
      Next

      ' 0: Column name
      ' 1: Column width
      ' 2: Column Type
      ' 3: Column Heading
      ' 4: Visible?

      result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")
      result(1).Add("LearningAimRef") : result(1).Add("20") : result(1).Add("system.string") : result(1).Add("Learning Aim Ref") : result(1).Add("True")
      result(2).Add("LearningAimRefTitle") : result(2).Add("120") : result(2).Add("system.string") : result(2).Add("Learning Aim Ref Title") : result(2).Add("True")
      result(3).Add("LearningAimRefType") : result(3).Add("15") : result(3).Add("system.string") : result(3).Add("Learning Aim Ref Type") : result(3).Add("True")
      result(4).Add("NotionalNVQLevel") : result(4).Add("15") : result(4).Add("system.string") : result(4).Add("Notional NVQ Level") : result(4).Add("True")
      ' AwardBodyCode is typed system.decimal, while the other code columns near it are strings.
      result(5).Add("AwardBodyCode") : result(5).Add("20") : result(5).Add("system.decimal") : result(5).Add("Award Body Code") : result(5).Add("True")
      ' The short name DC has the heading Discount Code. Field 3 of the row supplies the text
      ' shown to the user, so the heading can be clearer than the column name.
      result(6).Add("DC") : result(6).Add("15") : result(6).Add("system.string") : result(6).Add("Discount Code") : result(6).Add("True")
      result(7).Add("DCName") : result(7).Add("40") : result(7).Add("system.string") : result(7).Add("Discount Code Name") : result(7).Add("True")
      result(8).Add("DC_Type") : result(8).Add("15") : result(8).Add("system.string") : result(8).Add("Discount Code Type") : result(8).Add("True")
      result(9).Add("GradeRange") : result(9).Add("50") : result(9).Add("system.string") : result(9).Add("Grade Range") : result(9).Add("True")
      result(10).Add("Map") : result(10).Add("15") : result(10).Add("system.string") : result(10).Add("Map Type") : result(10).Add("True")
      result(11).Add("Size") : result(11).Add("15") : result(11).Add("system.decimal") : result(11).Add("Size") : result(11).Add("True")
      result(12).Add("SizeEquivalence") : result(12).Add("15") : result(12).Add("system.string") : result(12).Add("Size equivalence") : result(12).Add("True")
      ' Rows 13–16 are the only int32 columns after ID: minimum and maximum guided learning hours,
      ' total qualification time and guided learning hours.
      result(13).Add("MinimumGuidedLearningHours") : result(13).Add("15") : result(13).Add("system.int32") : result(13).Add("Min GLH") : result(13).Add("True")
      result(14).Add("MaximumGuidedLearningHours") : result(14).Add("15") : result(14).Add("system.int32") : result(14).Add("Max GLH") : result(14).Add("True")
      result(15).Add("TotalQualificationTime") : result(15).Add("15") : result(15).Add("system.int32") : result(15).Add("Total Qual Time") : result(15).Add("True")
      result(16).Add("GuidedLearningHours") : result(16).Add("15") : result(16).Add("system.int32") : result(16).Add("GLH") : result(16).Add("True")
      result(17).Add("OverallGradingType") : result(17).Add("15") : result(17).Add("system.string") : result(17).Add("Overall Grading") : result(17).Add("True")
      result(18).Add("GradingScale") : result(18).Add("50") : result(18).Add("system.string") : result(18).Add("Grading Scale") : result(18).Add("True")
      result(19).Add("QualType") : result(19).Add("30") : result(19).Add("system.string") : result(19).Add("Qual Type") : result(19).Add("True")
      ' InScope and the two national-data flags are strings, not booleans, even though their
      ' headings end in a question mark.
      result(20).Add("InScope") : result(20).Add("15") : result(20).Add("system.string") : result(20).Add("In Scope?") : result(20).Add("True")
      result(21).Add("L3VANationalData") : result(21).Add("15") : result(21).Add("system.string") : result(21).Add("L3VA National Data?") : result(21).Add("True")
      result(22).Add("CANationalData") : result(22).Add("15") : result(22).Add("system.string") : result(22).Add("CA National Data?") : result(22).Add("True")
      result(23).Add("WholeQualID") : result(23).Add("25") : result(23).Add("system.string") : result(23).Add("WholeQualID") : result(23).Add("True")
      result(24).Add("ValueAddedType") : result(24).Add("25") : result(24).Add("system.string") : result(24).Add("Value Added Type") : result(24).Add("True")
      ' The two latest-year columns are strings, as AcademicYearID is in the other specs of this
      ' class.
      result(25).Add("LatestL3VAAcYr") : result(25).Add("25") : result(25).Add("system.string") : result(25).Add("Latest VA AcYr") : result(25).Add("True")
      result(26).Add("LatestCAAcYr") : result(26).Add("25") : result(26).Add("system.string") : result(26).Add("Latest CA AcYr") : result(26).Add("True")

      Return result

   End Function

   ' ---------------------------------------------------------------------------
   ' Column Specification for : vLearningAimReferenceData_L3VA
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property vLearningAimReferenceData_L3VAColumnList As List(Of List(Of String))
      Get
         ' Delegates to the builder, so each read yields a new 4-row list.
         Return vLearningAimReferenceData_L3VAColumnArrayList()
      End Get
   End Property

   ''' <summary>
   ''' Builds 4 rows: a hidden ID, the academic year, the whole qualification identifier and its
   ''' description.
   ''' </summary>
   Private Function vLearningAimReferenceData_L3VAColumnArrayList() As List(Of List(Of String))

      Dim result As New List(Of List(Of String))

      ' 0 To 3 gives four rows, indices 0–3.
      For vColumnCount = 0 To 3
         result.Add(New List(Of String))
      Next

      ' 0: Column name
      ' 1: Column width
      ' 2: Column Type
      ' 3: Column Heading
      ' 4: Visible?

      result(0).Add("ID") : result(0).Add("1") : result(0).Add("system.int32") : result(0).Add("ID") : result(0).Add("False")
      ' WholeQualID is width 20 here, while vLearningAimReferenceData gives the same name width
      ' 25.
      result(1).Add("AcademicYearID") : result(1).Add("20") : result(1).Add("system.string") : result(1).Add("Academic Year ID") : result(1).Add("True")
      result(2).Add("WholeQualID") : result(2).Add("20") : result(2).Add("system.string") : result(2).Add("Whole Qual ID") : result(2).Add("True")
      result(3).Add("QualificationDescription") : result(3).Add("40") : result(3).Add("system.string") : result(3).Add("Qualification Description") : result(3).Add("True")

      Return result

   End Function


   ' ---------------------------------------------------------------------------
   ' Column Specification for : vGradingScheme_PassOnly_Graded_NoGrade
   ' ---------------------------------------------------------------------------

   Public ReadOnly Property vGradingScheme_PassOnly_Graded_NoGradeColumnList As List(Of List(Of String))
      Get
         ' Follows the same pattern as the other properties: the getter returns the builder's
         ' result directly, and no field keeps an earlier list.
         Return vGradingScheme_PassOnly_Graded_NoGradeColumnArrayList()
      End Get
   End Property


End Class
