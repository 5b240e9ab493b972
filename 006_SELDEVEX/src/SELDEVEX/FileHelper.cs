using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Data.SqlClient;
using System.IO;
using System.IO.Compression;
using System.Reflection;

namespace SELDEVEX
{
    /// <summary>
    /// This class can be used to delete, copy and compress server-side files.
    /// </summary>
    public class FileHelper
    {
        ///<summary>
        /// Deletes all files at the specified folder path, then deletes the folder.
        ///</summary>
        ///<param name="FolderPath">The folder to be removed</param>
        public static void DeleteAllFilesFromFolder(string FolderPath)
        {
            //Get all files from folder path and then delete each of them.
            if (!Directory.Exists(FolderPath))
                return;

            // Files are deleted before the subfolders, and the folder itself last, because
            // Directory.Delete without recursion fails on a folder that is not empty.
            foreach (string file in Directory.GetFiles(FolderPath))
            {
                File.Delete(file);
            }

            //Gets directories and then runs the delete method for each one.
            string[] innerFolders = Directory.GetDirectories(FolderPath);
            if (innerFolders.Count() > 0)
            {
                foreach (string folder in innerFolders)
                {
                    DeleteAllFilesFromFolder(folder);
                }
            }

            //Finally remove original folder
            Directory.Delete(FolderPath);
        }

        ///<summary>
        /// Deletes all files at the specified folder path, then deletes the folder.
        ///</summary>
        ///<param name="FolderPath">The folder to be removed</param>
        ///<param name="IgnoreFiles">Used to ignore individual files</param>
        ///<param name="IgnoreFolders">Used to ignore a whole folder and all of it's content</param>
        public static void DeleteAllFilesFromFolder(string FolderPath, string[] IgnoreFiles, string[] IgnoreFolders = null)
        {
            //Get all files from folder path and then delete each of them.
            if (!Directory.Exists(FolderPath))
                return;

            string[] Files = Directory.GetFiles(FolderPath);

            bool FolderRemainsEmpty = false;

            foreach (string file in Files)
            {
                // IgnoreFiles is matched against full paths, exactly as returned by GetFiles, and
                // it must not be null.
                if (!IgnoreFiles.Contains(file))
                    File.Delete(file);
                else
                    FolderRemainsEmpty = true;
            }

            //Gets directories and then runs the delete method for each one.
            string[] Folders = Directory.GetDirectories(FolderPath);

            if (Folders.Count() > 0)
            {
                foreach (string folder in Folders)
                {
                    // A null IgnoreFolders ignores nothing. Ignored folders are matched by full
                    // path and are skipped with all their contents.
                    if (IgnoreFolders == null || !IgnoreFolders.Contains(folder))
                    {
                        DeleteAllFilesFromFolder(folder, IgnoreFiles, IgnoreFolders);
                    }
                }
            }

            //Finally remove original folder
            if (IgnoreFolders == null || !IgnoreFolders.Contains(FolderPath))
            {
                // A subfolder that kept ignored content leaves this folder non-empty, so it is kept.
                if (!FolderRemainsEmpty && !Directory.EnumerateFileSystemEntries(FolderPath).Any())
                    Directory.Delete(FolderPath);
            }
        }

        ///<summary>
        /// Copies files and folders of the Source Folder Path to the Target Folder Path. Will create new files at the Target Path if they do not exist. Will not remove files that exist in the TargetPath that do not exist at the SourcePath
        ///</summary>
        ///<param name="SourcePath">The folder source to copy the contents from</param>
        ///<param name="TargetPath">The folder destination to copy the contents and sub folders to</param>
        public static void CopyAllFilesAndFolders(string SourcePath, string TargetPath)
        {
            //Create the target directory
            Directory.CreateDirectory(TargetPath);
            foreach (string file in Directory.GetFiles(SourcePath))
            {
                string Filename = Path.GetFileName(file);
                string destFile = Path.Combine(TargetPath, Filename);
                // Existing target files are overwritten, and target files that are not in the
                // source are left alone.
                File.Copy(file, destFile, true);
            }

            string[] innerFolders = Directory.GetDirectories(SourcePath);
            if (innerFolders.Count() > 0)
            {
                foreach (string folder in innerFolders)
                {
                    // The subfolder path is found by text replacement, so it replaces every
                    // occurrence of SourcePath inside the path, not only the prefix.
                    CopyAllFilesAndFolders(folder, folder.Replace(SourcePath, TargetPath));
                }
            }
        }

        ///<summary>
        /// Copies files and folders of the Source Folder Path to the Target Folder Path. Will create new files at the Target Path if they do not exist. Will not remove files that exist in the TargetPath that do not exist at the SourcePath
        ///</summary>
        ///<param name="SourcePath">The folder source to copy the contents from</param>
        ///<param name="TargetPath">The folder destination to copy the contents and sub folders to</param>
        ///<param name="IgnoreFiles">Used to ignore individual files</param>
        ///<param name="IgnoreFolders">Used to ignore a whole folder and all of it's content</param>
        public static void CopyAllFilesAndFolders(string SourcePath, string TargetPath, string[] IgnoreFiles, string[] IgnoreFolders = null)
        {
            //Create the target directory
            Directory.CreateDirectory(TargetPath);

            foreach (string file in Directory.GetFiles(SourcePath))
            {
                // IgnoreFiles must not be null and is matched against full source paths.
                if (!IgnoreFiles.Contains(file))
                {
                    string Filename = Path.GetFileName(file);
                    string destFile = Path.Combine(TargetPath, Filename);
                    File.Copy(file, destFile, true);
                }
            }

            string[] innerFolders = Directory.GetDirectories(SourcePath);
            if (innerFolders.Count() > 0)
            {
                foreach (string folder in innerFolders)
                {
                    if (IgnoreFolders == null || !IgnoreFolders.Contains(folder))
                    {
                        CopyAllFilesAndFolders(folder, folder.Replace(SourcePath, TargetPath), IgnoreFiles, IgnoreFolders);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the given file path relative to the folder of the entry assembly, or of the
        /// application where there is none
        /// </summary>
        /// <param name="filePath">The relative path of the file</param>
        public static string ApplicationPath(string filePath)
        {
            // Under ASP.NET there is no entry assembly, so the application's base folder is used.
            return System.IO.Path.GetDirectoryName(Assembly.GetEntryAssembly()?.Location ?? AppDomain.CurrentDomain.BaseDirectory) + "\\" + filePath;
        }

        ///<summary>
        /// Compresses the Source Folder Path to the Targetpath as a .zip file
        ///</summary>
        ///<param name="SourcePath">The folder source to compress</param>
        ///<param name="ZipFilePath">The target location on the server to create the compressed file, such as D:\Backup\Deploy.zip</param>
        public static void ZipFolder(string SourcePath, string ZipFilePath)
        {
            // Throws if the zip file already exists or the source folder is missing.
            ZipFile.CreateFromDirectory(SourcePath, ZipFilePath);
        }

        ///<summary>
        /// Deletes the file from the file path given
        ///</summary>
        ///<param name="FilePath">The location of the file to be deleted</param>
        public static void DeleteFile(string FilePath)
        {
            File.Delete(FilePath);
        }

        ///<summary>
        /// Copies a file from one location to another, and overwrites files if they exist
        ///</summary>
        ///<param name="SourceFile">the location of the source file</param>
        ///<param name="TargetFile">the location to copy the file to including the filename</param>
        public static void CopyFile(string SourceFile, string TargetFile)
        {
            File.Copy(SourceFile, TargetFile, true);
        }
    }
}
