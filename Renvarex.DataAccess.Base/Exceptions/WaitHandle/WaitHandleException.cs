/*
 * Base exception for named wait-handle failures that carries only the handle name. No message is
 * passed, so Message is the framework's default text.
 */
using System;
namespace Renvarex.DataAccess.Exceptions.WaitHandle {

    public class WaitHandleException : Exception {

        private string _handleName;

        public WaitHandleException(string handleName) {
            this.HandleName = handleName;
        }

        public string HandleName {
            get { return _handleName; }
            private set { _handleName = value; }
        }

    }

}
