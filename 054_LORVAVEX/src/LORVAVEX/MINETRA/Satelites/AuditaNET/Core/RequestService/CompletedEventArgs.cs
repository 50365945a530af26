namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.RequestService {
    // Event arguments of the request service's asynchronous calls, as the web-reference generator writes them;
    // the completion delegates beside this file name them. Nothing in the repository reads their results.
    
    public partial class ExistRequestSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal ExistRequestSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class FindDownloadsSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal FindDownloadsSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class GetClientSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal GetClientSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class GetDownloadSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal GetDownloadSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class GetFilePackageBackSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal GetFilePackageBackSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class GetPackageBackSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal GetPackageBackSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class GetRequestSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal GetRequestSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class SaveDownloadSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal SaveDownloadSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class SavePackageBackSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal SavePackageBackSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class SaveRecordPackageSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal SaveRecordPackageSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class SaveRequestSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal SaveRequestSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class TestCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal TestCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
    
    public partial class UpdateRequestSATCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        internal UpdateRequestSATCompletedEventArgs(System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
        }
    }
}
