// Stand-in for the Windows Shell COM library (Shell32): ShellClass.NameSpace, Folder.Items, Folder.CopyHere,
// for a folder or a .zip file (extracted with System.IO.Compression). Backslash paths work on Unix too.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;

namespace Shell32
{
    public class ShellClass
    {
        // Nothing when the path is neither a folder nor a file (as the shell does).
        public Folder NameSpace(object vDir)
        {
            string p = Folder.Norm(Convert.ToString(vDir));
            return Directory.Exists(p) || File.Exists(p) ? new Folder(p) : null;
        }
    }

    public class Folder
    {
        readonly string path;
        internal Folder(string p) { path = p; }
        internal static string Norm(string p) => Path.DirectorySeparatorChar == '/' ? p.Replace('\\', '/') : p;
        bool IsZip => File.Exists(path);

        // Top-level entries: files and folders of a folder, or of the archive.
        public FolderItems Items()
        {
            var l = new List<FolderItem>();
            if (IsZip)
                using (var z = ZipFile.OpenRead(path))
                    foreach (var n in z.Entries.Select(e => e.FullName.Replace('\\', '/').Split('/')[0]).Where(n => n != "").Distinct())
                        l.Add(new FolderItem(path, n));
            else
                foreach (var e in Directory.EnumerateFileSystemEntries(path)) l.Add(new FolderItem(null, e));
            return new FolderItems(l);
        }

        // The item of that name in this folder, or null.
        public FolderItem ParseName(string bName)
        {
            string p = Path.Combine(path, bName);
            return File.Exists(p) || Directory.Exists(p) ? new FolderItem(null, p) : null;
        }

        // Copies the items (FolderItems, FolderItem or a path) into this folder, replacing files that exist.
        // The options (no progress, yes to all…) change nothing here.
        public void CopyHere(object vItem, object vOptions = null)
        {
            if (IsZip) throw new NotSupportedException("Copie vers une archive non gérée");
            IEnumerable<FolderItem> items = vItem is FolderItems fi ? fi.List : vItem is FolderItem one ? new[] { one }
                : new[] { new FolderItem(null, Norm(Convert.ToString(vItem))) };
            foreach (var it in items)
            {
                if (it.Zip != null)
                    using (var z = ZipFile.OpenRead(it.Zip))
                        foreach (var e in z.Entries)
                        {
                            string n = e.FullName.Replace('\\', '/');
                            if (n != it.Name && !n.StartsWith(it.Name + "/")) continue;
                            string dest = Path.GetFullPath(Path.Combine(path, n.Replace('/', Path.DirectorySeparatorChar)));
                            if (!dest.StartsWith(Path.GetFullPath(path))) continue;
                            if (n.EndsWith("/")) { Directory.CreateDirectory(dest); continue; }
                            Directory.CreateDirectory(Path.GetDirectoryName(dest));
                            e.ExtractToFile(dest, true);
                        }
                else Copy(it.Path, Path.Combine(path, Path.GetFileName(it.Path.TrimEnd('/', '\\'))));
            }
        }

        static void Copy(string src, string dest)
        {
            if (File.Exists(src)) { File.Copy(src, dest, true); return; }
            Directory.CreateDirectory(dest);
            foreach (var e in Directory.EnumerateFileSystemEntries(src)) Copy(e, Path.Combine(dest, Path.GetFileName(e)));
        }
    }

    public class FolderItems : IEnumerable
    {
        internal readonly List<FolderItem> List;
        internal FolderItems(List<FolderItem> l) { List = l; }
        public int Count => List.Count;
        public FolderItem Item(object index) => List[Convert.ToInt32(index)];
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class FolderItem
    {
        internal readonly string Zip;
        internal FolderItem(string zip, string name) { Zip = zip; Name = zip == null ? System.IO.Path.GetFileName(name) : name; Path = zip == null ? name : System.IO.Path.Combine(zip, name); }
        public string Name { get; }
        public string Path { get; }
    }
}
