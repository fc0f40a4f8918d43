using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Renvarex.DataAccess.Exceptions {

    public class FileDataAccessException : DataAccessException {

        private string _fileName;

        /// <summary>
        /// innerException must be non-null because its Message is read in the base call. The
        /// overridden Message later returns the composed text, while the base Exception keeps the
        /// inner message.
        /// </summary>
        public FileDataAccessException(string fileName, Exception innerException, Operation operation=Operation.Open) : base(innerException.Message, innerException) {
            this._fileName = fileName;
            StringBuilder outputMessageBuilder = new StringBuilder();
            // The verb fills {1} and the file fills {0}. For example, Save with a.txt gives:
            // Unable to save "a.txt". with a trailing space before the detail.
            outputMessageBuilder.AppendFormat("Unable to {1} \"{0}\". ", fileName, GetOperationOutputMessage(operation));
            outputMessageBuilder.Append(GetExceptionDetailMessage(innerException, operation));

            this._message = outputMessageBuilder.ToString();
        }

        private string GetOperationOutputMessage(Operation operation) {
            string returnString;

            switch (operation) {
                case Operation.MakeReadOnly:
                    returnString = "make read only";
                    break;
                case Operation.MakeWritable:
                    returnString = "make writable";
                    break;
                case Operation.UpdateOpenXmlDocumentProperty:
                    returnString = "update Office file property";
                    break;

                default:
                    // Unlisted operations use their lowercased enum name, so Open gives "open" and
                    // Write gives "write".
                    returnString = operation.ToString().ToLower();
                    break;
            }

            return returnString;
        }


        public string FileName { get { return _fileName; } }

        public enum Operation {
            Open,
            Save,
            MakeReadOnly,
            MakeWritable,
            UpdateOpenXmlDocumentProperty,
            Read,
            Write
        }

        /// <summary>
        /// operation is nullable so that callers without a file operation can pass null. Null
        /// matches neither Save nor the property update, so ArgumentException then gets the
        /// invalid-filename text and InvalidOperationException gets the generic text.
        /// </summary>
        protected string GetExceptionDetailMessage(Exception ex, Operation? operation) {
            string returnString;


            // Matching uses only the simple type name, so a subclass gets the generic text unless
            // its own name is listed. For example, EndOfStreamException does not receive the
            // IOException text.
            switch (ex.GetType().Name) {
                case "XmlException":
                    returnString = "The file contains invalid XML.";
                    break;
                case "ArgumentException":
                    // During an Office property update, an ArgumentException keeps its own
                    // message. Elsewhere it is read as a bad file name.
                    if (operation.HasValue && operation.Value == Operation.UpdateOpenXmlDocumentProperty) {
                        returnString = ex.Message;
                    } else {
                        returnString = "The filename is invalid.";
                    }
                    break;
                case "PathTooLongException":
                    returnString = "The filename is too long. Paths to files must be under 260 characters long.";
                    break;
                case "DirectoryNotFoundException":
                    returnString = "The specified path is invalid (for example, it may be on an unmapped drive, or part of the path may not exist).";
                    break;
                case "FileNotFoundException":
                    returnString = "The file was not found.";
                    break;
                case "IOException":
                    // The low 16 bits of the HRESULT hold the Win32 code. When that code equals 67
                    // the network-name text is chosen, and every other IOException gets the
                    // locked-file text.
                    if ((Marshal.GetHRForException(ex) & 0xFFFF) == 67) {
                        returnString = "The network name could not be found. It may not exist, or there may be an issue preventing its lookup. Ensuring the WebClient service is running on the server may resolve this issue.";
                    } else {
                        returnString = "The file may be locked by another process or user. Try closing the file or any applications that may be accessing it and try again.";
                    }
                    break;
                case "UnauthorizedAccessException":
                    returnString = "The file may be read-only or the calling process does not have the permission to access it.";
                    break;
                case "NotSupportedException":
                    returnString = "The filename is in an invalid format.";
                    break;
                case "SecurityException":
                    returnString = "The calling process does not have the permission to access it.";
                    break;
                case "ArgumentOutOfRangeException":
                    returnString = ex.Message;
                    break;
                case "OpenXmlPackageException":
                    returnString = "The file is not a valid Office Open Xml file.";
                    break;
                case "InvalidOperationException":
                    if (operation.HasValue && operation.Value == Operation.Save) {
                        returnString = ex.Message;
                    } else {
                        // Outside Save this falls to the generic text, for example "An unhandled
                        // exception (System.InvalidOperationException) has occurred.". The break
                        // below is reached only from the Save branch.
                        goto default;
                    }
                    break;
                // The wait-handle exceptions from this library are matched here as well, so
                // CommonCode failures get specific wording.
                case "WaitHandleCouldNotBeCreatedException":
                    returnString = "The calling process does not have the permission to create a syncronisation handle.";
                    break;
                case "WaitHandleUnauthorizedAccessException":
                    returnString = "The calling process does not have the permission to access a syncronisation handle.";
                    break;
                default:
                    returnString = string.Format("An unhandled exception ({0}) has occurred.", ex.GetType().FullName);
                    break;
            }

            return returnString;
        }
    }

}
