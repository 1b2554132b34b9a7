' The tests drive the kiosk's own module and classes (GGlobal, Read).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GuiKDReader.Tests")>
