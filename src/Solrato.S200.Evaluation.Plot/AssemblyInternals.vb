' The test project (tests/S200PlotTests.vb) reads the plots' points, cut-off and ranking through this part's Friend members.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Solrato.Tests")>
