// Stand-in for the Interop Forms Toolkit library Microsoft.InteropFormTools: the markers that expose a
// form, its initializers and its methods to COM hosts, the shared toolbox and the plug-in base.
// Without COM there is no host to serve, so the markers carry no data and the toolbox holds no state.
using System;
using System.ComponentModel;

namespace Microsoft.InteropFormTools
{
    /// <summary>Marks a form that a COM host may open.</summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = false)]
    public sealed class InteropFormAttribute : Attribute
    {
    }

    /// <summary>Marks a constructor a COM host may call to open the form with arguments.</summary>
    [AttributeUsage(AttributeTargets.Constructor)]
    public sealed class InteropFormInitializerAttribute : Attribute
    {
    }

    /// <summary>Marks a form method a COM host may call.</summary>
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class InteropFormMethodAttribute : Attribute
    {
    }

    /// <summary>The toolbox shared by the interop forms of an application (My.InteropToolbox).</summary>
    public class InteropToolbox
    {
    }

    /// <summary>Base of a plug-in: a component (not a form) that names and describes itself to its host.</summary>
    public abstract class FormPlugin : Component
    {
        public abstract string Name { get; }

        public abstract string Description { get; }
    }
}
