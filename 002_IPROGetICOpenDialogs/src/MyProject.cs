// The piece of Visual Basic's My namespace that the C# files call (MyProject.Computer).
using Microsoft.VisualBasic.Devices;

namespace IPROGetICOpenDialogs.My;

internal static class MyProject
{
    internal static readonly Computer Computer = new Computer();
}
