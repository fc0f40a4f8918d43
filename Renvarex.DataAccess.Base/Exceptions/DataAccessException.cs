using System;

namespace Renvarex.DataAccess.Exceptions {

    /// <summary>
    /// Exception relating to a failed operation executed by a DataAccess class
    /// </summary>
    public class DataAccessException : Exception {
        protected string _message;
        public DataAccessException(string message) : base(message) {
            this._message = message;
        }
        public DataAccessException(string message, Exception innerException) : base(message, innerException) {
            this._message = message;
        }
        /// <summary>
        /// Returns the stored text, so subclasses can replace the message after the base
        /// constructor has run by assigning _message.
        /// </summary>
        public override string Message { get { return this._message; } }
    }

}
