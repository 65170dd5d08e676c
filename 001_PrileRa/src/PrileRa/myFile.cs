using System;
using System.IO;
using System.Linq;

namespace PrileRa
{
    /// <summary>
    /// File helpers that swallow exceptions, log them, and report failure through the return value
    /// (0 or false).
    /// </summary>
    public class myFile
    {
        public static bool _flagAppDomain;
        /// <summary>
        /// cesta aplikace BEZ nazvu souboru
        /// </summary>
        /// <returns></returns>
        public static string App_Path(bool withFileName = false)
        {
            // Only the folder form is supported; asking for the file name always throws.
            if (withFileName) throw new Exception("App_Path param withFileName is not supported");
            return AppContext.BaseDirectory;
        }
        /// <summary>
        /// Kontroluje jestli soubor v dane ceste existuje
        /// </summary>
        /// <param name="_pathfile">soubor.xxx</param>
        /// <returns>true/false</returns>
        public static bool FileExist(string _pathfile)
        {
            try
            {
                return File.Exists(_pathfile);
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message, _pathfile); return false; }
        }
        /// <summary>
        /// sytec velikosti files
        /// </summary>
        /// <param name="_pathfile"></param>
        /// <returns></returns>
        public static double FileSize(string _pathfile)
        {
            try
            {
                FileInfo fInfo = new FileInfo(_pathfile);
                if (fInfo.Exists)
                    return fInfo.Length;
                // A missing file reports size 0, the same as an empty file.
                return 0;
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e, _pathfile); return 0; }
        }
        public static bool FileRename(string _pathfileOLD, string _pathfileNEW)
        {
            try
            {
                // File.Move refuses to overwrite, so an existing target is deleted first; if that
                // delete fails, the move then throws, is logged and gives false.
                if (File.Exists(_pathfileNEW)) FileDelete(_pathfileNEW);
                File.Move(_pathfileOLD, _pathfileNEW);
                return true;
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e, _pathfileOLD, _pathfileNEW); return false; }
        }
        /// <summary>
        /// smazat zadany file
        /// </summary>
        /// <param name="_pathfile"></param>
        /// <returns></returns>
        public static bool FileDelete(string _pathfile)
        {
            try
            {
                File.Delete(_pathfile);
                return true;            
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e, _pathfile); return false; }
        }
        /// <summary>
        /// pokud existuje file dle _pathfileOLD tak jej prejmenuje _pathfileNEW
        /// </summary>
        /// <param name="_pathfileOLD"></param>
        /// <param name="_pathfileNEW"></param>
        /// <returns></returns>
        public static bool FileMove(string _pathfileOLD, string _pathfileNEW)
        {
            try
            {
                // A missing source is not an error: nothing moves and true is still returned.
                if (FileExist(_pathfileOLD))
                {
                    if (FileExist(_pathfileNEW))
                    {
                        FileDelete(_pathfileNEW);
                    }

                    File.Move(_pathfileOLD, _pathfileNEW);
                }
                return true;
            }
            catch (Exception e){ logWrite.Add(EnumlogWriteType.error, e.Message, _pathfileOLD, _pathfileNEW); return false; }
        }
        /// <summary>
        /// pokud slozka existuje tak nic neudela, ve jinem pripade ji vytvori
        /// </summary>
        /// <param name="_path"></param>
        /// <returns></returns>
        public static bool CreateDeepFolder(string _path)
        {
            try
            {
                // Treats any last segment containing a dot as a file name and creates its parent
                // instead, so a folder named like "v1.2" is never created itself.
                if (Path.GetFileName(_path).Contains("."))
                {
                    _path = Path.GetDirectoryName(_path);
                }

                if (Directory.Exists(_path))
                {
                    return true;
                }
                Directory.CreateDirectory(_path);
                return true;
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e, e, _path); return false; }
        }
        /// <summary>
        /// smazat vsechny subory ve slozce
        /// </summary>
        /// <param name="_pathFolder"></param>
        /// <returns></returns>
        public static bool FileDeleteAllInFolder(string _pathFolder)
        {
            try
            {
                // Deletes files in all subfolders too but leaves the folder tree in place; the
                // first failing delete stops the loop and returns false.
                string[] filePaths = Directory.GetFiles(_pathFolder, "*.*", SearchOption.AllDirectories);
                foreach (string filePath in filePaths)
                    File.Delete(filePath);
                return true;
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message, _pathFolder); return false; }
        }
        /// <summary>
        /// smazat slozku, prazdna i uplna
        /// </summary>
        /// <param name="_pathDir"></param>
        /// <returns></returns>
        public static bool DirDelete(string _pathDir)
        {
            try
            {
                
                if (Directory.Exists(_pathDir))
                {
                    Directory.Delete(_pathDir, true);
                }
                // Success means the folder is gone afterwards, so a path that never existed also
                // returns true.
                return !Directory.Exists(_pathDir);               
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e, _pathDir); return false; }

        }
        
    }
}
