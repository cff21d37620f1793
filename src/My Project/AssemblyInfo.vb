Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("peldeRen")>
<Assembly: AssemblyProduct("peldeRen")>
<Assembly: ComVisible(False)>

' CheckdbVersion reads the program version as "8.12" from 8.1.2.
<Assembly: AssemblyVersion("8.1.2.0")>
<Assembly: AssemblyFileVersion("8.1.2.0")>

' The tests reach the default form instances (My.Forms) that the program itself uses.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("peldeRen.Tests")>
