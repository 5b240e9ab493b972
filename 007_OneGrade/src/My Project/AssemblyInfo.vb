Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("OneGrade")>
<Assembly: AssemblyCompany("ZalreRex Ltd.")>
<Assembly: AssemblyProduct("OneGrade")>
<Assembly: ComVisible(False)>

' Application.ProductVersion (Major.Minor.Build) must equal the database's SystemVersion row.
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
