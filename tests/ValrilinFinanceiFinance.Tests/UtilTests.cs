/*
 * xUnit tests for clsUtil. One zips a temp folder holding one file under a password and checks
 * that the entry is encrypted. The other moves a folder with the flag false and checks that the
 * file exists in both places.
 */
using System;
using System.IO;
using System.Linq;
using ICSharpCode.SharpZipLib.Zip;
using Xunit;

namespace Valrilin.Finance.iFinance.Tests
{
    public class UtilTests
    {
        [Fact]
        public void ZipFilesProtegeComASenhaDada()
        {
            string pasta = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pasta);
            File.WriteAllText(Path.Combine(pasta, "iFinance.sqlite"), "dados");

            // The zip path is a sibling of the folder, so the archive is not written inside the
            // folder being zipped.
            clsUtil.ZipFiles(pasta + "/", pasta + ".zip", "segredo");

            // Single throws unless the archive holds exactly one entry, so an extra or missing
            // entry also fails the test.
            using (ZipFile zip = new ZipFile(pasta + ".zip"))
                Assert.True(zip.Cast<ZipEntry>().Single().IsCrypted);
        }

        [Fact]
        public void MoveDirectorySemApagarAOrigemCopia()
        {
            string origem = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")), destino = origem + "-destino";
            Directory.CreateDirectory(origem);
            File.WriteAllText(Path.Combine(origem, "recibo.jpg"), "recibo");

            clsUtil.MoveDirectory(origem, destino, false);

            Assert.True(File.Exists(Path.Combine(origem, "recibo.jpg")));
            Assert.True(File.Exists(Path.Combine(destino, "recibo.jpg")));
        }
    }
}
