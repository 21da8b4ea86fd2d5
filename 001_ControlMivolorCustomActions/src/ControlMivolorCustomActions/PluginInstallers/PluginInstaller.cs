/*
 * Base class for per-application installers. It keeps the InstallContext passed in at construction
 * and offers four empty virtual steps named after the install phases. Subclasses override the
 * steps they need and call the base version in them.
 */
using System.Collections;
using System.Collections.Generic;
using System.Configuration.Install;
using System.Security.AccessControl;
using System.Security.Principal;
using Microsoft.Win32;

namespace ControlMivolorCustomActions.PluginInstallers
{
    internal abstract class PluginInstaller
    {
        /// <summary>
        /// The setter is private, so the context is fixed after construction; it may be null, which
        /// the subclasses check for.
        /// </summary>
        public InstallContext Context { get; private set; }

        public PluginInstaller(InstallContext context)
        {
            this.Context = context;
        }

        public virtual void Commit(IDictionary savedState)
        {
        }

        public virtual void Install(IDictionary stateSaver)
        {
        }

        public virtual void Rollback(IDictionary savedState)
        {
        }

        public virtual void Uninstall(IDictionary savedState)
        {
        }
    }
}
