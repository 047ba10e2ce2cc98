/*
 * Runs CreateIIS7Dir against a temporary copy of a fixture applicationHost.config and checks the
 * saved XML. Called first with "Docs" and then with "/Docs", it should leave one "/Docs"
 * application beside "/", and that application's root virtual directory should point at the second
 * path.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using GalvaVik.Designer;
using Xunit;

public class IISVistaUtilitiesTests
{
    [Fact]
    public void CreatesTheApplicationThenRepointsItsRootDirectory()
    {
        string config = Path.GetTempFileName();
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "applicationHost.config"), config, true);
        // The stubbed ServerManager loads and saves whichever file this variable names.
        Environment.SetEnvironmentVariable("IIS_APPHOST_CONFIG", config);

        Assert.True(IISVistaUtilities.CreateIIS7Dir("/srv/docs", "Docs"));
        Assert.True(IISVistaUtilities.CreateIIS7Dir("/srv/docs2", "/Docs"));

        XElement site = XDocument.Load(config).Descendants("site").Single();
        File.Delete(config);
        Assert.Equal(new[] { "/", "/Docs" }, site.Elements("application").Select(a => (string)a.Attribute("path")));
        XElement docs = site.Elements("application").Last();
        Assert.Equal(new[] { "/:/srv/docs2" }, docs.Elements("virtualDirectory").Select(v => v.Attribute("path").Value + ":" + v.Attribute("physicalPath").Value));
    }
}
