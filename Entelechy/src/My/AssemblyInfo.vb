Imports System.Reflection
Imports System.Runtime.InteropServices

' General Information about an assembly is controlled through the following
' set of attributes. Change these attribute values to modify the information
' associated with an assembly.

' Review the values of the assembly attributes

' AssemblyCompany and AssemblyProduct name the folder under %APPDATA% that AppData uses
' (Application.CompanyName & "\" & Application.ProductName).
<Assembly: AssemblyTitle("Entelechy")>
<Assembly: AssemblyDescription("Chat client")>
<Assembly: AssemblyCompany("Entelechy")>
<Assembly: AssemblyProduct("Entelechy")>
<Assembly: AssemblyCopyright("Copyright © Entelechy")>
<Assembly: AssemblyTrademark("")>

<Assembly: ComVisible(False)>

'The following GUID is for the ID of the typelib if this project is exposed to COM.
'StoredPassword.GenKey looks this attribute up and fails when it is missing.
<Assembly: Guid("64b353fa-a0f3-4342-8bc5-ca8d91f9df26")>

' Version information for an assembly consists of the following four values:
'
'      Major Version
'      Minor Version
'      Build Number
'      Revision
'
' You can specify all the values or you can default the Build and Revision Numbers
' by using the '*' as shown below:
' <Assembly: AssemblyVersion("1.0.*")>

' modConstants.Version shows My.Application.Info.Version; CheckUpdates compares the file
' version against the update list.
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>

' The tests drive the program's forms and modules as the program itself does.
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("Entelechy.Tests")>
