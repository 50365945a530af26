/*
 * Loads, filters and writes the single permission set stored as XML in Permisos.cfg, or in another
 * file named by the caller. Reads go through GetFromFile, which deserializes the file and decrypts
 * the user password and each Base64 connection string. Most reads then pass the projects through
 * RemoveProjectsWithOutConnection, which keeps only those whose Ebook database answers. Save fills
 * blank connection strings from the project definitions, encrypts them and overwrites the file.
 * The file name is instance state, so any call given a non-empty fileName changes it for every
 * later call on the same instance.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.EntityObjects.Permissions;
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using static LORVAVEX.EVRERA.Funciones;
using static LORVAVEX.EVRERA.GLOBAL;

namespace SATProcessCore.DataLayer.Permissions
{
    /// <summary>
    /// Permission source backed by the local XML file Permisos.cfg, with connection strings
    /// encrypted. It requires Lorvavex.sys beside the assembly.
    /// </summary>
    public class CLS_ProjectPermissionFile_DAL : IPermissions
    {
        /// <summary>
        /// Folder of the executing assembly, which can differ from the AppDomain base directory
        /// used when a caller supplies a file name.
        /// </summary>
        public static string Directory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        private string PermissionsFileName = Path.Combine(Directory, "Permisos.cfg");
        /// <summary>
        /// Written to the file when the file does not exist yet; Save changes this object's user
        /// fields and project strings in place.
        /// </summary>
        private ProjectPermission DEFAULT_PERMISSION = new ProjectPermission();

        public CLS_ProjectPermissionFile_DAL()
        {
            if (!File.Exists(Path.Combine(Directory, "Lorvavex.sys")))
            {
                throw new FileNotFoundException("No se encontro el archivo Lorvavex.sys");
            }

            // CONFIG is read only while its Server is still empty, so later instances reuse the
            // values already loaded.
            if (string.IsNullOrEmpty(CONFIG.Server))
            {
                CONFIG.Read();
            }
        }

        public ProjectPermission GetDefault(string fileName = "")
        {
            try
            {
                // A supplied name is resolved against the application base directory and stays in
                // the field for later calls.
                if (!string.IsNullOrEmpty(fileName))
                {
                    PermissionsFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName);
                }
                if (!File.Exists(PermissionsFileName))
                {
                    // A first run creates the file from the empty default, so the read below finds
                    // a file.
                    Save(DEFAULT_PERMISSION);
                }

                // GetFromFile throws on any failure, so the filtering is not reached.
                ProjectPermission permission = GetFromFile(PermissionsFileName);

                return RemoveProjectsWithOutConnection(permission);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// The file holds one permission set for whoever saved it, so userInitials does not select
        /// anything here.
        /// </summary>
        public ProjectPermission GetByUserInitials(string userInitials, string fileName = "")
        {
            try
            {
                if (!string.IsNullOrEmpty(fileName))
                {
                    PermissionsFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName);
                }
                if (!File.Exists(PermissionsFileName))
                {
                    Save(DEFAULT_PERMISSION);
                }

                ProjectPermission permission = GetFromFile(PermissionsFileName);

                return RemoveProjectsWithOutConnection(permission);
            }
            catch (Exception)
            {
                throw;
            }
        }

        public DataTable GetTableProjects(string userInitials, string sourceData)
        {
            try
            {
                var result = ProjectTable.GetStructure();

                // GetByUserInitials may create the file, and it drops projects that fail the
                // connection check before the rows are built.
                foreach (var proyecto in GetByUserInitials(userInitials, sourceData).Projects)
                {
                    result.Rows.Add(proyecto.Id, proyecto.Name, proyecto.EbookConnectionString);
                }

                return result;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Each project gets up to three attempts, counted only when VerifyDatabaseConnection
        /// throws. Each such failure is traced and followed by a 300000 ms (five minute) sleep.
        /// After the third exception index is 3, the loop stops and the project is dropped, so one
        /// unreachable database delays the call by about fifteen minutes.
        /// </summary>
        private ProjectPermission RemoveProjectsWithOutConnection(ProjectPermission permission)
        {
            var result = new System.Collections.Generic.List<Project>();
            foreach (var project in permission.Projects)
            {
                var index = 0;
                var isValid = false;
                while (index <= 2 && !isValid)
                {
                    try
                    {
                        isValid = SqlHelper.VerifyDatabaseConnection(project.EbookConnectionString, 999);
                    }
                    catch (Exception)
                    {
                        Trace.WriteLine($"{DateTime.Now} - Realizando Intento {index + 1} de verificacion");
                        index++;
                        Thread.Sleep(300000);
                    }
                }
                if (isValid)
                {
                    result.Add(project);
                }
            }
            permission.Projects = result;
            return permission;
        }

        public Project GetProjectById(int projectId, string fileName)
        {
            try
            {
                if (!string.IsNullOrEmpty(fileName))
                {
                    PermissionsFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName);
                }
                // PermissionsFileName is already absolute, and Path.Combine returns an absolute
                // second argument unchanged, so this yields the same path.
                var projectFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, PermissionsFileName);

                // Unlike the other reads, this one creates no missing file and makes no connection
                // check; an id that is not in the file gives null.
                var permission = GetFromFile(projectFile);

                return permission.Projects.Find(x => x.Id == projectId);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Get Permissions By UserInitials and Module
        /// </summary>
        public ProjectPermission GetByUserInitials(string userInitials, string moduleName, string fileName = "")
        {
            try
            {
                if (!string.IsNullOrEmpty(fileName))
                {
                    PermissionsFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName);
                }

                // moduleName is not used, and a missing file is not created first, so GetFromFile
                // throws.
                ProjectPermission permission = GetFromFile(PermissionsFileName);

                return RemoveProjectsWithOutConnection(permission);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Save Permissions In Default File
        /// </summary>
        public bool Save(ProjectPermission permission)
        {
            try
            {
                // The user is looked up again by the stored initials; a user who is not found
                // leaves all three user fields null.
                CLS_USUARIO user = CLS_USUARIO.GetUsuaurioByInicialesDbPass(permission.UserInitials);

                permission.UserInitials = user?.Iniciales;
                permission.UserLogin = user?.Login;
                // Only a non-blank password is encrypted; a blank or null one is written as it is.
                permission.UserPassword = string.IsNullOrWhiteSpace(user?.Password) ? user?.Password : CLS_Encryption.AES256_Encrypt(user?.Password);

                foreach (var item in permission.Projects)
                {
                    // Project definitions from GetProjectFromSys are used only to fill connection
                    // strings that are blank.
                    var project = new CLS_Project().GetProjectFromSys(item.Id);

                    if (string.IsNullOrWhiteSpace(item.EbookConnectionString))
                    {
                        item.EbookConnectionString = SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase);
                    }
                    if (string.IsNullOrWhiteSpace(item.PasswordConnectionString))
                    {
                        item.PasswordConnectionString = SqlHelper.BuildSQLConnectionString(project.PasswordServer, project.PasswordUser, project.PasswordPassword, project.PasswordDatabase);
                    }
                    if (string.IsNullOrWhiteSpace(item.EstuderConnectionString))
                    {
                        item.EstuderConnectionString = SqlHelper.BuildSQLConnectionString(project.EstuderServer, project.EstuderUser, project.EstuderPassword, project.EstuderDatabase);
                    }

                    // IsBase64String decides whether a value counts as already encrypted: Save
                    // encrypts only non-Base64 values and GetFromFile decrypts only Base64 ones,
                    // so a value stored encrypted is not encrypted twice.
                    if (!string.IsNullOrWhiteSpace(item.EbookConnectionString) && !IsBase64String(item.EbookConnectionString))
                    {
                        item.EbookConnectionString = CLS_Encryption.AES256_Encrypt(item.EbookConnectionString);
                    }
                    if (!string.IsNullOrWhiteSpace(item.PasswordConnectionString) && !IsBase64String(item.PasswordConnectionString))
                    {
                        item.PasswordConnectionString = CLS_Encryption.AES256_Encrypt(item.PasswordConnectionString);
                    }
                    if (!string.IsNullOrWhiteSpace(item.EstuderConnectionString) && !IsBase64String(item.EstuderConnectionString))
                    {
                        item.EstuderConnectionString = CLS_Encryption.AES256_Encrypt(item.EstuderConnectionString);
                    }
                }

                // StreamWriter overwrites the file rather than appending to it.
                using (StreamWriter sw = new StreamWriter(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, PermissionsFileName)))
                {
                    XmlSerializer serializador = new XmlSerializer(typeof(ProjectPermission));
                    serializador.Serialize(sw, permission);
                }

                return true;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Besides reading the file, it decrypts the user password when non-blank and each
        /// project's Base64 connection strings.
        /// </summary>
        private ProjectPermission GetFromFile(string fullName)
        {
            try
            {
                using (StreamReader sr = new StreamReader(fullName))
                {
                    XmlSerializer serializador = new XmlSerializer(typeof(ProjectPermission));
                    var permission = (ProjectPermission)serializador.Deserialize(sr);

                    if (permission != null)
                    {
                        permission.UserPassword = string.IsNullOrWhiteSpace(permission?.UserPassword) ? permission?.UserPassword : CLS_Encryption.AES256_Decrypt(permission?.UserPassword);
                        foreach (var project in permission.Projects)
                        {
                            try
                            {
                                // The returned definition is discarded. If this call or a decrypt
                                // throws, the empty catch below swallows it, and that project
                                // keeps the strings not yet decrypted as they were stored.
                                _ = new CLS_Project().GetProjectFromSys(project.Id);

                                if (!string.IsNullOrWhiteSpace(project.EbookConnectionString) && IsBase64String(project.EbookConnectionString))
                                {
                                    project.EbookConnectionString = CLS_Encryption.AES256_Decrypt(project.EbookConnectionString);
                                }
                                if (!string.IsNullOrWhiteSpace(project.PasswordConnectionString) && IsBase64String(project.PasswordConnectionString))
                                {
                                    project.PasswordConnectionString = CLS_Encryption.AES256_Decrypt(project.PasswordConnectionString);
                                }
                                if (!string.IsNullOrWhiteSpace(project.EstuderConnectionString) && IsBase64String(project.EstuderConnectionString))
                                {
                                    project.EstuderConnectionString = CLS_Encryption.AES256_Decrypt(project.EstuderConnectionString);
                                }
                            }
                            catch
                            {

                            }
                        }
                    }

                    return permission;
                }
            }
            catch (Exception)
            {
                // A missing file or invalid XML is passed on to the caller.
                throw;
            }
        }

        public CLS_USUARIO GetUserByInitials(string Initials)
        {
            try
            {
                // Uses the DbPass lookup, the same one Save uses.
                return CLS_USUARIO.GetUsuaurioByInicialesDbPass(Initials);
            }
            catch (Exception)
            {
                throw;
            }
        }
    }
}
