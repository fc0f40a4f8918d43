/*
 * Raised when an existing named event handle stays inaccessible after its permissions are changed.
 */
namespace Renvarex.DataAccess.Exceptions.WaitHandle {

    public class WaitHandleUnauthorizedAccessException : WaitHandleException {
        public WaitHandleUnauthorizedAccessException(string handleName) : base(handleName) {}
    }

}
