Imports System.Reflection
Imports System.Runtime.CompilerServices

<Assembly: AssemblyTitle("ZaltaRo")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: InternalsVisibleTo("ZaltaRo.Tests")>
