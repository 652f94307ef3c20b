' The test project (tests/KineticsAffinityTests.vb) runs the screening fit through this part's Friend classes.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Solrato.Tests")>
