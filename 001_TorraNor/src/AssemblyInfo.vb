Imports System.Runtime.CompilerServices

' The modules are Friend; the VB tests call them.
<Assembly: InternalsVisibleTo("TorraNor.Tests")>
