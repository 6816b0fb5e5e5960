' Title, product and version of the program, as Help › About (AboutBox1) shows them.
<Assembly: System.Reflection.AssemblyTitle("Umgebungslärm")>
<Assembly: System.Reflection.AssemblyProduct("Umgebungslärm")>
<Assembly: System.Reflection.AssemblyVersion("1.0.0.0")>
