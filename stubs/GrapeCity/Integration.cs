// Stand-in for GrapeCity InputMan: the GrapeCity.Win.Editors.Integration namespace. The project
// imports it with a C# using directive but calls nothing in it; C# needs the namespace to hold a
// type, so this file gives it one that nothing else sees.
namespace GrapeCity.Win.Editors.Integration
{
    internal static class NamespaceHolder
    {
    }
}
