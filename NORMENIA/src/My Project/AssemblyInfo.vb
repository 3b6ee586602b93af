' The tests reach the program's Friend members (forms' controls, modules).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>
