// Stand-in for the platform's running-object table: the host start registers its application
// under "IronCAD.Application", and GetObject below hands it out to the add-ins in its process.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace HostScene
{
    public static class RunningObjects
    {
        private static readonly Dictionary<string, object> table = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public static void Register(string progId, object obj) { lock (table) table[progId] = obj; }
        public static void Revoke(string progId) { lock (table) table.Remove(progId); }
        public static object Get(string progId) { lock (table) return table.TryGetValue(progId, out var o) ? o : null; }
    }
}

/// <summary>
/// Stand-in for Visual Basic's GetObject, which fails on this platform: a module in the global
/// namespace, so a VB caller's unqualified GetObject(, "IronCAD.Application") binds here before
/// the project's imports and gets the running host's application. Other requests go on to the
/// VB runtime as before.
/// </summary>
[Microsoft.VisualBasic.CompilerServices.StandardModule]
public static class HostGetObject
{
    public static object GetObject(string PathName = null, string Class = null)
    {
        if (string.IsNullOrEmpty(PathName) && Class != null)
        {
            var o = HostScene.RunningObjects.Get(Class);
            if (o != null) return o;
        }
        return Microsoft.VisualBasic.Interaction.GetObject(PathName, Class);
    }
}
