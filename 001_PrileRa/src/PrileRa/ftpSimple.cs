using System.Collections.Generic;
using System.IO;
using System.Net;

namespace PrileRa
{
    public class ftpSimple
    {
        public static bool UploadFtpFile(string FtpServer, string FtpPath, string FtpUser, string FtpPass, string LocalPath, string FileName)
        {
            try
            {
                string requestUriString = Path.Combine("ftp://", FtpServer, FtpPath.TrimStart('/', '\\'), FileName).Replace(    Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
                string path = Path.Combine(LocalPath, FileName);
                using (WebClient webClient = new WebClient())
                {
                    webClient.Credentials = new NetworkCredential(FtpUser, FtpPass);
                    // Uploads LocalPath\FileName to a remote file of the same name.
                    webClient.UploadFile(requestUriString, path);
                }
                return true;
            }
            catch (System.Exception e)
            {
                logWrite.Add(EnumlogWriteType.error, e.Message);
                return false;
            };
        }

        public static bool DownloadFtpFile(string FtpServer, string FtpPath, string FtpUser, string FtpPass, string LocalPath, string FileName)
        {
            try
            {
                string requestUriString = Path.Combine("ftp://", FtpServer, FtpPath.TrimStart('/', '\\'), FileName).Replace(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
                string path = Path.Combine(LocalPath, FileName);
                using (WebClient webClient = new WebClient())
                {
                    webClient.Credentials = new NetworkCredential(FtpUser, FtpPass);
                    // Saves the remote file as LocalPath\FileName.
                    webClient.DownloadFile(requestUriString, path);
                }
                return true;
            }
            catch (System.Exception e)
            {
                logWrite.Add(EnumlogWriteType.error, e.Message);
                return false;
            }
        }

        public static bool DeleteFtpFile(string FtpServer, string FtpPath, string FtpUser, string FtpPass, string FileName)
        {
            try
            {
                string requestUriString = Path.Combine("ftp://", FtpServer, FtpPath.TrimStart('/', '\\'), FileName).Replace(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
                FtpWebRequest ftpWebRequest = (FtpWebRequest)WebRequest.Create(requestUriString);
                ftpWebRequest.Credentials = new NetworkCredential(FtpUser, FtpPass);
                // DELE is the FTP delete command; a server refusal surfaces as a WebException and
                // returns false.
                ftpWebRequest.Method = "DELE";
                FtpWebResponse ftpWebResponse = (FtpWebResponse)ftpWebRequest.GetResponse();
                ftpWebResponse.Close();
                return true;
            }
            catch (System.Exception e)
            {
                logWrite.Add(EnumlogWriteType.error, e.Message);
                return false;
            };
        }
        public static bool RenameFtpFile(string FtpServer, string FtpPath, string FtpUser, string FtpPass, string FileName, string NewFileName)
        {
            try
            {
                string requestUriString = Path.Combine("ftp://", FtpServer, FtpPath.TrimStart('/', '\\'), FileName).Replace(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
                FtpWebRequest ftpWebRequest = (FtpWebRequest)WebRequest.Create(requestUriString);
                ftpWebRequest.Credentials = new NetworkCredential(FtpUser, FtpPass);
                ftpWebRequest.Method = "RENAME";
                // NewFileName is sent as given, so a bare name renames the file in place, within
                // the same remote folder.
                ftpWebRequest.RenameTo = NewFileName;
                FtpWebResponse ftpWebResponse = (FtpWebResponse)ftpWebRequest.GetResponse();
                ftpWebResponse.Close();
                return true;
            }
            catch (System.Exception e)
            {
                logWrite.Add(EnumlogWriteType.error, e.Message);
                return false;
            };
        }

        public static List<string> FilesListFtp(string FtpServer, string FtpPath, string FtpUser, string FtpPass)
        {

            try
            {
                // Same URI rule without a file name, addressing the folder itself.
                string requestUriString = Path.Combine("ftp://", FtpServer, FtpPath.TrimStart('/', '\\')).Replace(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
                FtpWebRequest ftpWebRequest = (FtpWebRequest)WebRequest.Create(requestUriString);
                ftpWebRequest.Credentials = new NetworkCredential(FtpUser, FtpPass);
                // NLST asks for a bare list of names, one per line.
                ftpWebRequest.Method = "NLST";
                using (FtpWebResponse ftpWebResponse = (FtpWebResponse)ftpWebRequest.GetResponse())
                using (StreamReader streamReader = new StreamReader(ftpWebResponse.GetResponseStream()))
                {
                    var returns = new List<string>();

                    // Reading stops at the end of the stream or at the first empty line.
                    for (string text = streamReader.ReadLine(); !string.IsNullOrEmpty(text); text = streamReader.ReadLine())
                        returns.Add(GetFileNameFromPath(text));

                    return returns;
                }
            }
            catch (System.Exception e)
            {
                logWrite.Add(EnumlogWriteType.error, e.Message);
                // Null on failure, which callers can tell apart from an empty folder's empty list.
                return null;
            };
        }

        public static string GetFileNameFromPath(string path)
        {
            return Path.GetFileName(path);
        }
        public static string CombineFtpPath(string basePath, string fileName)
        {
            // Same separator rule as the URIs above, without the scheme, e.g. "in" + "a.txt" gives
            // "in/a.txt".
            return Path.Combine(basePath, fileName).Replace(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
        }
    }
}
