namespace SATProcessCore.StatisticalService {
    
    /// <summary>
    /// Represents a WCF contract.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="StatisticalService.IService")]
    public interface IService {
        
        /// <summary>
        /// Represents the SubmitCheck operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SubmitCheck", ReplyAction="http://tempuri.org/IService/SubmitCheckResponse")]
        int SubmitCheck(CLS_ProductCheck_Info check);
        
        /// <summary>
        /// Represents the SubmitCheck operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SubmitCheck", ReplyAction="http://tempuri.org/IService/SubmitCheckResponse")]
        System.Threading.Tasks.Task<int> SubmitCheckAsync(CLS_ProductCheck_Info check);
        
        /// <summary>
        /// Represents the GetLastProductVerification operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetLastProductVerification", ReplyAction="http://tempuri.org/IService/GetLastProductVerificationResponse")]
        System.DateTime GetLastProductVerification(string product_name, string hash);
        
        /// <summary>
        /// Represents the GetLastProductVerification operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/GetLastProductVerification", ReplyAction="http://tempuri.org/IService/GetLastProductVerificationResponse")]
        System.Threading.Tasks.Task<System.DateTime> GetLastProductVerificationAsync(string product_name, string hash);
        
        /// <summary>
        /// Represents the SaveStatistics operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SaveStatistics", ReplyAction="http://tempuri.org/IService/SaveStatisticsResponse")]
        int[] SaveStatistics(string datos);
        
        /// <summary>
        /// Represents the SaveStatistics operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IService/SaveStatistics", ReplyAction="http://tempuri.org/IService/SaveStatisticsResponse")]
        System.Threading.Tasks.Task<int[]> SaveStatisticsAsync(string datos);
    }
}
