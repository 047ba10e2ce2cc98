/*
 * Maps an IIS application under the server's first site to a physical folder, adding the
 * application if it is absent or otherwise replacing its root virtual directory, then commits
 * through ServerManager.
 */
using System;
using Microsoft.Web.Administration;
using Microsoft.VisualBasic;

namespace GalvaVik.Designer
{
    public class IISVistaUtilities
    {
        public static bool CreateIIS7Dir(string sPhysicalPath, string sVirDirName)
        {
            // Application paths are looked up with a leading slash, so "Docs" becomes "/Docs"
            // before the lookup.
            if (!sVirDirName.StartsWith("/", StringComparison.InvariantCultureIgnoreCase))
            {
                sVirDirName = "/" + sVirDirName;
            }

            using (var oServerManager = new Microsoft.Web.Administration.ServerManager())
            {
                Microsoft.Web.Administration.Application app;
                // Only the first site in the collection is ever changed.
                Site site = oServerManager.Sites[0];

                app = site.Applications[sVirDirName];

                if (Information.IsNothing(app))
                {
                    app = site.Applications.Add(sVirDirName, sPhysicalPath);
                }
                else
                {
                    // remove the root virtual dir, if it exists.
                    VirtualDirectory vir = app.VirtualDirectories["/"];
                    if (!Information.IsNothing(vir))
                    {
                        app.VirtualDirectories.Remove(vir);
                    }
                    app.VirtualDirectories.Add("/", sPhysicalPath);
                }

                oServerManager.CommitChanges();
            }

            // Every path that does not throw returns true, so failures show up only as exceptions.
            return true; // successfully created
        }
    }
}
