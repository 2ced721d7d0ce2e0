' The tests drive the windows through their controls.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MibeRex.Tests")>
