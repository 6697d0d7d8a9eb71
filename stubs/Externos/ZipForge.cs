// Stand-in for ComponentAce ZipForge.NET, which is not served here. It keeps only the members the
// code calls and hands the work on to SharpZipLib. Entry names are relative to BaseDir.
namespace ComponentAce.Compression.ZipForge
{
    using System;
    using System.IO;
    using System.Text.RegularExpressions;
    using ICSharpCode.SharpZipLib.Zip;

    public class ZipForge : IDisposable
    {
        private ZipFile _arquivo;

        public string FileName { get; set; }
        public string BaseDir { get; set; }

        /// <summary>Empty means no protection.</summary>
        public string Password { set { _arquivo.Password = value; } }

        public void OpenArchive(FileMode mode)
        {
            _arquivo = mode == FileMode.Create ? ZipFile.Create(FileName) : new ZipFile(FileName);
            if (mode == FileMode.Create) _arquivo.BeginUpdate();
        }

        public void ExtractFiles(string FileMask)
        {
            foreach (ZipEntry entrada in _arquivo)
            {
                if (!entrada.IsFile || !Mascara(FileMask).IsMatch(Path.GetFileName(entrada.Name))) continue;
                string destino = Path.Combine(BaseDir, entrada.Name);
                Directory.CreateDirectory(Path.GetDirectoryName(destino));
                using (Stream origem = _arquivo.GetInputStream(entrada))
                using (Stream saida = File.Create(destino))
                {
                    origem.CopyTo(saida);
                }
            }
        }

        public void AddFiles(string FileMask)
        {
            string pastaBase = Path.GetFullPath(BaseDir).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            foreach (string arquivo in Directory.GetFiles(Path.GetDirectoryName(Path.GetFullPath(FileMask)), "*", SearchOption.AllDirectories))
            {
                if (Mascara(Path.GetFileName(FileMask)).IsMatch(Path.GetFileName(arquivo)))
                    _arquivo.Add(arquivo, Path.GetFullPath(arquivo).Substring(pastaBase.Length));
            }
        }

        public void CloseArchive()
        {
            if (_arquivo == null) return;
            if (_arquivo.IsUpdating) _arquivo.CommitUpdate();
            _arquivo.Close();
            _arquivo = null;
        }

        public void Dispose()
        {
            CloseArchive();
        }

        private static Regex Mascara(string mascara)
        {
            return new Regex("^" + Regex.Escape(mascara).Replace(@"\*", ".*").Replace(@"\?", ".") + "$", RegexOptions.IgnoreCase);
        }
    }
}
