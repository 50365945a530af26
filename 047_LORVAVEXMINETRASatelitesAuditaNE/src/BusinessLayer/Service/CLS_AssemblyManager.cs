/*
 * Loads an add-on DLL into a separate AppDomain and runs it through a proxy object created inside
 * that domain. The add-on's code therefore runs there and is released when that domain is
 * unloaded. LoadAssembly must come first: it unloads any earlier domain, creates a new one with
 * the host's base directory, configuration file and evidence, and asks the proxy to load the file.
 * VerifyRequirements and ExecuteOption throw until a proxy exists. ExecuteOption gets the add-on's
 * result back as JSON text and deserializes it into a CLS_ServerZeroClient.Response. FeedBack
 * wraps a callback that receives FeedBackInfo values.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Security.Policy;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_AssemblyManager
    {
        /// <summary>
        /// Progress of a running add-on: caption, text and percentage.
        /// </summary>
        public class FeedBackInfo
        {
            public string Caption { get; set; }
            public string Description { get; set; }
            public int Progress { get; set; }
        }

        /// <summary>
        /// Channel an add-on reports its progress through; the host decides what to do with it.
        /// </summary>
        public class FeedBack
        {
            /// <summary>
            /// May be null; SendFeedBack then does nothing.
            /// </summary>
            private readonly Action<FeedBackInfo> Receiver;

            public FeedBack(Action<FeedBackInfo> receiver)
            {
                Receiver = receiver;
            }

            public void SendFeedBack(FeedBackInfo info)
            {
                // Runs the callback synchronously on the caller's thread.
                Receiver?.Invoke(info);
            }
        }

        //Domain where we're going to load a DLL
        private AppDomain LoadedAssembly;
        /// <summary>
        /// Set by LoadAssembly and cleared by UnloadAssembly; VerifyRequirements and ExecuteOption
        /// test it for null before use.
        /// </summary>
        private CLS_AssemblyProxy proxy;

        /// <summary>
        /// Calling this again unloads the earlier domain before replacing the stored domain and
        /// proxy.
        /// </summary>
        public void LoadAssembly(string DomainName, string AssemblyPath)
        {
            try
            {
                //Get the full name of the executing assembly
                string assemblyName = Assembly.GetExecutingAssembly().FullName;

                //Setup options to create domain
                AppDomainSetup setup = new AppDomainSetup();
                // Sharing the host's base directory lets the new domain resolve this assembly,
                // which it needs in order to create CLS_AssemblyProxy.
                setup.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory;
                setup.DisallowBindingRedirects = false;
                setup.DisallowCodeDownload = true;
                // Reuses the host's configuration file; with DisallowBindingRedirects false, its
                // binding redirects also apply in the new domain.
                setup.ConfigurationFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;

                //Create Evidence
                Evidence evidence = new Evidence(AppDomain.CurrentDomain.Evidence);

                //Create a domain to load the assembly
                UnloadAssembly();
                // The copied Evidence gives the new domain the same evidence as the current one.
                LoadedAssembly = AppDomain.CreateDomain(DomainName, evidence, setup);

                //Create the proxy inside the new domain
                proxy = (CLS_AssemblyProxy)LoadedAssembly.CreateInstanceAndUnwrap(assemblyName, typeof(CLS_AssemblyProxy).FullName);

                //Load assembly
                proxy.LoadAssembly(AssemblyPath);
            }
            catch (Exception ex)
            {
                // Failures from the proxy inside the other domain arrive here and are rethrown
                // with a "LoadAssembly:" prefix on the message.
                throw new Exception(string.Format("LoadAssembly: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Failures while unloading are swallowed; the domain and proxy fields are cleared after a
        /// successful unload.
        /// </summary>
        public void UnloadAssembly()
        {
            try
            {
                if (LoadedAssembly != null)
                {
                    // Unloading the domain is what releases the add-on assembly; the proxy stops
                    // working at the same time, which is why both fields are cleared together.
                    AppDomain.Unload(LoadedAssembly);
                    LoadedAssembly = null;
                    proxy = null;
                }
            }
            catch { }
        }

        /// <summary>
        /// Runs the same type and signature checks that ExecuteOption performs but creates and
        /// invokes nothing, so an add-on can be checked right after it is loaded.
        /// </summary>
        public void VerifyRequirements()
        {
            try
            {
                if (proxy == null)
                {
                    throw new Exception("No ha cargado un dll.");
                }
                proxy.VerifyAssemblyRequirements();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyRequirements: {0}", ex.Message));
            }
        }

        public CLS_ServerZeroClient.Response ExecuteOption(string Id, string Params)
        {
            try
            {
                if (proxy == null)
                {
                    throw new Exception("No ha cargado un dll.");
                }
                // The proxy returns JSON text rather than the result object, so only a string
                // crosses the domain boundary. The as cast yields null if the deserialized value
                // is some other type.
                string json = proxy.ExecuteOption(Id, Params);
                object obj = CLS_Json.DeserializeObject(json, typeof(CLS_ServerZeroClient.Response));
                return obj as CLS_ServerZeroClient.Response;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecuteOption: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Because it derives from MarshalByRefObject, CreateInstanceAndUnwrap hands back a
        /// reference to it, so these methods, including Assembly.LoadFrom, run inside the add-on
        /// domain rather than the host.
        /// </summary>
        private class CLS_AssemblyProxy : MarshalByRefObject
        {
            private Assembly LoadedAssembly;

            public void LoadAssembly(string AssemblyPath)
            {
                System.IO.FileInfo fileInfo = new System.IO.FileInfo(AssemblyPath);
                // The extension check comes before the existence check and ignores case:
                // "Addon.DLL" passes, while "addon.exe" fails even if the file exists.
                if (fileInfo.Extension.ToLower() != ".dll")
                {
                    throw new Exception("El archivo seleccionado no es un DLL.");
                }
                if (!fileInfo.Exists)
                {
                    throw new Exception("El archivo DLL no existe.");
                }
                // Calling this again on the same proxy replaces the stored assembly.
                this.LoadedAssembly = Assembly.LoadFrom(AssemblyPath);
            }

            private Type GetClsExecuteType()
            {
                if (this.LoadedAssembly == null)
                {
                    throw new Exception("No se ha cargado el DLL necesario.");
                }
                // Matches on the simple type name in any namespace; if several types share that
                // name, the first one returned by GetTypes is used.
                Type[] clsExecuteTypes = (from x in this.LoadedAssembly.GetTypes()
                                          where x.Name == "CLS_Execute"
                                          select x).ToArray();
                if (clsExecuteTypes.Length == 0)
                {
                    throw new Exception("No existe la clase \"CLS_Execute\" en el DLL especificado.");
                }
                return clsExecuteTypes[0];
            }

            private MethodInfo GetDefaultMethodInfo(Type ExecuteType)
            {
                // Looks up a public method by name only; if the class has more than one public
                // overload with this name, GetMethod throws instead of choosing one.
                MethodInfo methodInfoDefaultExecute = ExecuteType.GetMethod("ExecuteOption");
                if (methodInfoDefaultExecute == null)
                {
                    throw new Exception("No existe la función \"ExecuteOption\" en la clase \"CLS_Execute\" dentro del DLL especificado.");
                }
                ParameterInfo[] parametersInfoDefaultExecute = methodInfoDefaultExecute.GetParameters();
                // Only the parameter count and the three string types are checked; the return type
                // is not, because the result is serialized whatever it is.
                if (parametersInfoDefaultExecute.Length != 3)
                {
                    throw new Exception("La función \"ExecuteOption\" debe recibir 3 parámetros \"ExecuteOption(String Id, String Args, String Path)\" dentro del DLL especificado.");
                }
                if (parametersInfoDefaultExecute[0].ParameterType != typeof(String))
                {
                    throw new Exception("La función \"ExecuteOption\" debe recibir como primer parámetro una cadena (String) dentro del DLL especificado.");
                }
                if (parametersInfoDefaultExecute[1].ParameterType != typeof(String))
                {
                    throw new Exception("La función \"ExecuteOption\" debe recibir como segundo parámetro una cadena (String) dentro del DLL especificado.");
                }
                if (parametersInfoDefaultExecute[2].ParameterType != typeof(String))
                {
                    throw new Exception("La función \"ExecuteOption\" debe recibir como tercer parámetro una cadena (String) dentro del DLL especificado.");
                }
                return methodInfoDefaultExecute;
            }

            public void VerifyAssemblyRequirements()
            {
                Type ExecuteType = GetClsExecuteType();
                GetDefaultMethodInfo(ExecuteType);
            }

            public string ExecuteOption(string Id, string Params)
            {
                Type ExecuteType = GetClsExecuteType();
                MethodInfo methodInfoDefaultExecute = GetDefaultMethodInfo(ExecuteType);
                // A new instance is built on every call through the public parameterless
                // constructor; if there is none, GetConstructor returns null and this line throws.
                object obj = ExecuteType.GetConstructor(Type.EmptyTypes).Invoke(new object[] { });
                // The third argument is the directory holding the loaded DLL. The method's return
                // value is serialized to JSON before it goes back across the domain boundary.
                return CLS_Json.SerializeObject(methodInfoDefaultExecute.Invoke(obj, new object[] { Id, Params, System.IO.Path.GetDirectoryName(LoadedAssembly.Location) }));
            }
        }

    }
}
