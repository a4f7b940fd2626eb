Imports System.Reflection
Imports System.Runtime.CompilerServices

<Assembly: AssemblyTitle("BribeNia")>
<Assembly: AssemblyProduct("BribeNia")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: InternalsVisibleTo("BribeNia.Tests")>
