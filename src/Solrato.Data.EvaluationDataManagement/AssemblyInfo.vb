Imports System.Reflection

<Assembly: AssemblyTitle("")> 
<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("Solrato AB")> 
<Assembly: AssemblyProduct("Solrato.Data.EvaluationDataManagement")> 
<Assembly: AssemblyCopyright("Copyright (c) 2005, Solrato AB")> 
<Assembly: AssemblyTrademark("")> 
<Assembly: CLSCompliant(True)> 
<Assembly: AssemblyVersion("2.0.0.0")> 
<Assembly: AssemblyFileVersion("2.0.0.0")> 
