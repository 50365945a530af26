using System;
using System.Data;
using System.Diagnostics;
using System.Web.Services;
using System.ComponentModel;

[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
[System.Diagnostics.DebuggerStepThroughAttribute()]
public sealed class DataTableOperationCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
    private object[] results;

    internal DataTableOperationCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
            base(exception, cancelled, userState) {
        this.results = results;
    }
    
    public System.Data.DataTable GetResultTable() {
        this.RaiseExceptionIfNecessary();
        return ((System.Data.DataTable)(this.results[0]));
    }
}
