/*
 * Decides whether a file on a store path differs from a file on a server path. Each path is
 * wrapped in clsFileInfo, which captures the FileInfo and, when the file exists, its version
 * resource. Change then compares the two wrappers field by field, ignoring case.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Management.Automation;
using System.Data.SqlClient;


namespace GlobalClass
{
    public class clsFileStoreServer
    {
        public clsFileInfo ServerFullName;
        public clsFileInfo StoreFullName;
        public clsFileStoreServer(string ServerFullName, string StoreFullName)
        {
            this.ServerFullName = new clsFileInfo(ServerFullName);
            this.StoreFullName = new clsFileInfo(StoreFullName);
        }
        public bool Change
        {
            get
            {
             // True when any compared attribute differs. The directory is not compared, so
             // identical files in different folders count as unchanged.
             return !StoreFullName.Equals(ServerFullName );
            }
        }

    }
    public class clsFileInfo
    {

        private FileInfo fi;
        private FileVersionInfo fvi;
        public FileInfo fileinfo { get { return fi; } }
        public FileVersionInfo fileversioninfo { get { return fvi; } }

      public clsFileInfo (string FullName)
        {
            fi = new System.IO.FileInfo(FullName);
            // A missing file gets no FileVersionInfo, and the version-based properties below then
            // return empty strings.
            fvi = File.Exists(FullName) ? System.Diagnostics.FileVersionInfo.GetVersionInfo(FullName) : null;
        }
        public string FullName
        {
            get { return fileinfo.FullName; }
            set 
            {
                // Replaces both cached objects together, so the version data matches the new path.
                fi = new System.IO.FileInfo(value);
                fvi = File.Exists(value) ? System.Diagnostics.FileVersionInfo.GetVersionInfo(value) : null;
            }
        }
        public string Name { get { return fileinfo.Name; } }
        public string Extension { get { return fileinfo.Extension ?? ""; } }
        public DateTime LastWriteTime { get { return fileinfo.LastWriteTime; } }

        public string CompanyName { get { return fileversioninfo?.CompanyName ?? ""; } }
        public string FileVersion { get { return fileversioninfo?.FileVersion ?? ""; } }
   public string Comments { get { return fileversioninfo?.Comments ?? ""; } }

   /// <summary>
   /// Compares name, extension, last write time, company, file version and comments, and stops at
   /// the first difference. Times are compared as default ToString text, which has no fractions of
   /// a second, so two writes within the same second compare equal.
   /// </summary>
   public bool Equals(clsFileInfo other)
   {
       if (Name.ToUpper() != other.Name.ToUpper()) return false;
       else
           if (Extension.ToUpper() != other.Extension.ToUpper()) return false;
           else
               if (LastWriteTime.ToString().ToUpper() != other.LastWriteTime.ToString().ToUpper()) return false;
               else
                   if (CompanyName.ToUpper() != other.CompanyName.ToUpper()) return false;
                   else
                       if (FileVersion.ToUpper() != other.FileVersion.ToUpper()) return false;
                       else
                           if (Comments.ToUpper() != other.Comments.ToUpper()) return false;
                           else return true;
   }

    }
}
