/*
 * Raised when a named event handle already exists where creation was required.
 */
namespace Renvarex.DataAccess.Exceptions.WaitHandle {

    public class WaitHandleCouldNotBeCreatedException : WaitHandleException {
        public WaitHandleCouldNotBeCreatedException(string handleName) : base(handleName) {}
    }

}
