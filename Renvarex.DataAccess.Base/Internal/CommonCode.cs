/*
 * Opens a named event handle shared between processes and creates it when it is absent. A first
 * plain open records whether the handle is missing or access was denied. A missing handle is
 * created with an access list for Everyone. A denied handle is reopened with permission rights,
 * its Everyone deny rule is swapped for an allow rule, and it is opened again with default rights.
 * Creation and access failures surface as the library's wait-handle exceptions.
 */
using System;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Threading;
using Renvarex.DataAccess.Exceptions.WaitHandle;

namespace Renvarex.DataAccess.Internal {
    
    internal class CommonCode {
        private CommonCode() {}

        internal static EventWaitHandle CreateOrOpenWaitHandle(string handleName, bool initialState = true, EventResetMode mode = EventResetMode.AutoReset) {
            EventWaitHandle waitHandle = null;
            bool waitHandleNotFound = false;
            bool waitHandleAccessIssue = false;
            bool createdNew;

            try {
                waitHandle = EventWaitHandle.OpenExisting(handleName);
            }
            catch (WaitHandleCannotBeOpenedException) { waitHandleNotFound = true; }
            catch (UnauthorizedAccessException) { waitHandleAccessIssue = true; }


            // The world (Everyone) SID is the subject of every rule below.
            SecurityIdentifier sid = new SecurityIdentifier(WellKnownSidType.WorldSid, null);

            if (waitHandleNotFound) {
                // The new handle denies Everyone the rights to wait on or signal it, but allows
                // reading and changing permissions. A later caller that is denied can therefore
                // still open it in the branch below.
                EventWaitHandleSecurity waitHandleSecurityAuthority = new EventWaitHandleSecurity();
                EventWaitHandleAccessRule accessRule = new EventWaitHandleAccessRule(
                    sid,
                    EventWaitHandleRights.Synchronize | EventWaitHandleRights.Modify,
                    AccessControlType.Deny);
                waitHandleSecurityAuthority.AddAccessRule(accessRule);

                accessRule = new EventWaitHandleAccessRule(
                    sid,
                    EventWaitHandleRights.ChangePermissions | EventWaitHandleRights.ReadPermissions,
                    AccessControlType.Allow);
                waitHandleSecurityAuthority.AddAccessRule(accessRule);

                waitHandle = new EventWaitHandle(initialState, mode, handleName, out createdNew, waitHandleSecurityAuthority);

                // A false value means a handle with this name already existed, for example one
                // created by another process after the failed open. That case is reported instead
                // of being used.
                if (!createdNew) {
                    throw new WaitHandleCouldNotBeCreatedException(handleName);
                }
            } else if (waitHandleAccessIssue) {
                try {
                    // The handle is opened with only the rights the deny rule leaves allowed,
                    // which is enough to read and rewrite its access list.
                    waitHandle = EventWaitHandle.OpenExisting(handleName, EventWaitHandleRights.ChangePermissions | EventWaitHandleRights.ReadPermissions);
                    EventWaitHandleSecurity waitHandleSecurityAuthority = waitHandle.GetAccessControl();
                    EventWaitHandleAccessRule accessRule = new EventWaitHandleAccessRule(
                        sid, 
                        EventWaitHandleRights.Modify | EventWaitHandleRights.Synchronize,
                        AccessControlType.Deny);
                    
                    waitHandleSecurityAuthority.RemoveAccessRule(accessRule);

                    accessRule = new EventWaitHandleAccessRule(
                        sid,
                        EventWaitHandleRights.Modify | EventWaitHandleRights.Synchronize,
                        AccessControlType.Allow);

                    waitHandleSecurityAuthority.AddAccessRule(accessRule);

                    // The edited access list is written back to the handle; without this call, the
                    // rule changes stay only in the local security object.
                    waitHandle.SetAccessControl(waitHandleSecurityAuthority);
                    
                    // The handle is reopened with default rights because the one from the
                    // permission-only open cannot be waited on or signalled.
                    waitHandle = EventWaitHandle.OpenExisting(handleName);
                }
                catch (UnauthorizedAccessException) {
                    throw new WaitHandleUnauthorizedAccessException(handleName);
                }
            }

            // When the first open succeeded, that handle is returned unchanged.
            return waitHandle;
        }
    }

}
