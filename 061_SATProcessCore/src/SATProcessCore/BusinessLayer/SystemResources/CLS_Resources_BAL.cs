using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;

namespace SATProcessCore.BusinessLayer.SystemResources
{
    /// <summary>
    /// Keeps the last status of the verified resources in a file beside the program
    /// (ResourcesStatus.json): resource, result, message, and whether it is being verified.
    /// </summary>
    public class CLS_Resources_BAL
    {
        public string PathFile { get; set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ResourcesStatus.json");

        public void SaveFile(List<CLS_VerifyResources.ResourceInfo> resources)
        {
            var status = (resources ?? new List<CLS_VerifyResources.ResourceInfo>()).Select(x => new
            {
                Resource = x.Resource.ToString(),
                x.Success,
                x.Verifying,
                x.ErrorMessage,
                Date = DateTime.Now
            });
            File.WriteAllText(PathFile, JsonConvert.SerializeObject(status, Formatting.Indented));
        }
    }
}
