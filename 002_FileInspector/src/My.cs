// Visual Basic's My, which a C# project doesn't get: the computer whose FileSystem FileInspector uses.
namespace FileInspector.My
{
    internal static class MyProject
    {
        internal static readonly Microsoft.VisualBasic.Devices.Computer Computer = new Microsoft.VisualBasic.Devices.Computer();
    }
}
