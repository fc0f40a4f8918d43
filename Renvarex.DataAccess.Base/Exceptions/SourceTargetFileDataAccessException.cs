/*
 * Reports a failed two-file operation such as copy, move or archive. The base constructor composes
 * an open-style message, and this constructor replaces it with "Unable to <op> "<source>" to
 * "<target>". " plus the shared detail text, which is looked up with a null operation.
 */
using System;
using System.Text;

namespace Renvarex.DataAccess.Exceptions {

    public class SourceTargetFileDataAccessException : FileDataAccessException {

        private string _targetFileName;

        public SourceTargetFileDataAccessException(string fileName, string targetFileName, Exception innerException, Operation operation= Operation.Copy) : base(fileName, innerException, FileDataAccessException.Operation.Open) {
            _targetFileName = targetFileName;
            StringBuilder outputMessageBuilder = new StringBuilder();
            outputMessageBuilder.AppendFormat("Unable to {2} \"{0}\" to \"{1}\". ", fileName, targetFileName, operation.ToString().ToLower());
            outputMessageBuilder.Append(GetExceptionDetailMessage(innerException, null));
            _message = outputMessageBuilder.ToString();
        }

        public string TargetFileName { get { return _targetFileName; } }

        /// <summary>
        /// Hides the base Operation enum, so Operation inside this class means Copy, Move or
        /// Archive. The base call therefore names the base enum explicitly.
        /// </summary>
        public new enum Operation {
            Copy,
            Move,
            Archive
        }
    }
}
