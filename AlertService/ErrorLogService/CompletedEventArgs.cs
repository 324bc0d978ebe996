/*
 * Carries results of asynchronous error-log calls to handlers of the matching delegate. Each
 * internal constructor stores the raw result array beside the error, cancellation flag and user
 * state kept by AsyncCompletedEventArgs. Result then rethrows any failure or cancellation before
 * casting the array's first element.
 */
namespace ErrorLogService {

    public delegate void WriteErrorLogCompletedEventHandler(object sender, WriteErrorLogCompletedEventArgs e);

    public class WriteErrorLogCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;

        internal WriteErrorLogCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public bool Result {
            get {
                // Throws when the call failed or was cancelled, so no value is read from an
                // incomplete result.
                this.RaiseExceptionIfNecessary();
                return ((bool)(this.results[0]));
            }
        }
    }

    public delegate void GetErrorLogDetailsCompletedEventHandler(object sender, GetErrorLogDetailsCompletedEventArgs e);

    public class GetErrorLogDetailsCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;

        internal GetErrorLogDetailsCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) :
                base(exception, cancelled, userState) {
            this.results = results;
        }

        public System.Data.DataTable Result {
            get {
                this.RaiseExceptionIfNecessary();
                // A null first element comes back as a null table.
                return ((System.Data.DataTable)(this.results[0]));
            }
        }
    }
}
