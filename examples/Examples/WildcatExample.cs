/*
 * Runs a fixed chain of REST requests one at a time: Start registers named steps, Next sends the
 * next one with a Callback, and a completed request reaches Completed, which prints the result,
 * stores the account, file or copy that later steps read, and calls Next again. Running past the
 * last step ends the message loop with 0; a step that is not sent, a final failure or the watchdog
 * ends it with 1. The order matters, since list needs the account from connect, and move, delete
 * and undelete need the copy.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Elnerex.Wildcat.RestClient;

namespace Examples
{
    // wildcat URL USER PASSWORD [FOLDER]: signs in to the file-sharing service at URL (such as the stand-in
    // stubs/WildcatServer) and runs one request after another on the files of the user's first account, printing
    // each result; the copy it makes is moved into FOLDER (default: where it is). The client sends from Windows
    // Forms timers, so this needs an X display (xvfb-run).
    sealed class WildcatExample : IWildcatClientNotifications
    {
        /// <summary>
        /// Steps in sending order; each pairs the printed name with a function that sends the
        /// request with the given callback and returns whether it was sent.
        /// </summary>
        readonly List<KeyValuePair<string, Func<RestRequestCallback, bool>>> _steps = new List<KeyValuePair<string, Func<RestRequestCallback, bool>>>();
        /// <summary>
        /// Index of the next step; Next increments it before sending.
        /// </summary>
        int _next;
        /// <summary>
        /// Set by Stop and returned by Start after Application.Run returns.
        /// </summary>
        int _exitCode;
        /// <summary>
        /// Filled in by Completed: _account after connect, _file after list and again after get,
        /// _copy after copy.
        /// </summary>
        WildcatAccount _account;
        WildcatFile _file;
        WildcatFile _copy;

        public static int Run(string[] args)
        {
            if (args.Length < 3)
            {
                Console.Error.WriteLine("usage: wildcat URL USER PASSWORD [FOLDER]");
                return 2;
            }
            return new WildcatExample().Start(args[0], args[1], args[2], args.Length > 3 ? args[3] : null);
        }

        int Start(string url, string user, string password, string folder)
        {
            WildcatClient client = RestAccessManager.GetManager().WildcatClient;
            client.RestClientNotifications = this;
            client.ConfigureRestRequestsResender(1000, false);

            // The lambdas are only stored here and read the fields when called, so they see the
            // values that earlier steps stored.
            Step("connect", cb => client.Connect(url, user, password, cb));
            Step("list", cb => new WildcatGetFileListRequest(cb).Execute(_account.AccountRefId));
            Step("get", cb => new WildcatGetFileRequest(cb).Execute(_file.Id));
            Step("rename", cb => new WildcatRenameFileRequest(cb).Execute(_file.Id, "Renamed " + _file.Name));
            Step("check in", cb => new WildcatCheckInFileRequest(cb).Execute(_file.Id, true));
            Step("copy", cb => new WildcatCopyRecordsRequest(cb).Execute(_file.Id, "Copy of " + _file.Name, _file.ParentId));
            Step("move", cb => new WildcatMoveRecordsRequest(cb).Execute(_copy.Id, _copy.Name, folder ?? _copy.ParentId));
            Step("delete", cb => new WildcatDeleteFileRequest(cb).Execute(_copy.Id));
            Step("undelete", cb => new WildcatUndeleteRecordsRequest(cb).Execute(new List<string> { _copy.Id }));
            Step("search", cb => new WildcatSearchFilesRequest(cb).Execute(_account.AccountRefId, "Copy of"));
            Step("contacts", cb => new WildcatGetContactsRequest(cb).Execute());
            Step("account users", cb => new WildcatGetAccountUsersRequest(cb).Execute(_account.AccountRefId, null));
            Step("disconnect", cb => client.Disconnect(cb));

            // A Windows Forms timer ticks on the message-loop thread; it is never stopped, so its
            // first tick after 60000 ms ends a run that is still going, whichever step it is in.
            Timer watchdog = new Timer { Interval = 60000 };
            watchdog.Tick += delegate { Console.WriteLine("no answer within a minute"); Stop(1); };
            watchdog.Start();
            // Only the first request is sent before the loop starts; each further step is sent
            // from Completed while Application.Run pumps messages.
            Next();
            Application.Run();
            return _exitCode;
        }

        void Step(string name, Func<RestRequestCallback, bool> send)
        {
            _steps.Add(new KeyValuePair<string, Func<RestRequestCallback, bool>>(name, send));
        }

        void Next()
        {
            // Running past the last step is the only path to exit code 0.
            if (_next == _steps.Count)
            {
                Stop(0);
                return;
            }
            KeyValuePair<string, Func<RestRequestCallback, bool>> step = _steps[_next++];
            // A new Callback per step carries the step name, which Completed uses to tell list
            // results from copy results.
            if (!step.Value(new Callback(this, step.Key)))
            {
                Console.WriteLine(step.Key + ": not sent");
                Stop(1);
            }
        }

        void Stop(int exitCode)
        {
            // Set before the loop is asked to exit so Start returns it; a later Stop overwrites
            // it.
            _exitCode = exitCode;
            Application.ExitThread();
        }

        void Completed(string step, object result)
        {
            Console.WriteLine(step + ":");
            // Results are told apart by runtime type: each as cast yields null for any other type,
            // and the first matching branch wins.
            WildcatConnectRequest.RequestResults connected = result as WildcatConnectRequest.RequestResults;
            WildcatDeleteRecordsRequestBase.RequestResults changed = result as WildcatDeleteRecordsRequestBase.RequestResults;
            List<WildcatFile> files = result as List<WildcatFile>;
            if (connected != null)
            {
                Console.WriteLine("  " + Describe(connected.User) + ", session " + connected.MjSessionId);
                foreach (KeyValuePair<WildcatAccount, string> account in connected.Accounts)
                    Console.WriteLine("  account " + account.Key.AccountName + " (" + account.Key.AccountRefId + ", " + account.Key.Description + ") as " + account.Value);
                // Later steps use the first key of the accounts dictionary; First throws when
                // there are no accounts.
                _account = connected.Accounts.Keys.First();
            }
            else if (files != null)
            {
                files.ForEach(file => Console.WriteLine("  " + Describe(file)));
                // list and copy both yield file lists, so the step name decides whether the first
                // file becomes _file or _copy; any other step's list is only printed, and an empty
                // list from list or copy throws on files[0].
                if (step == "list")
                    _file = files[0];
                else if (step == "copy")
                    _copy = files[0];
            }
            else if (result is WildcatFile)
            {
                // The single file from get replaces _file, so rename, check in and copy use the
                // fetched record.
                _file = (WildcatFile)result;
                Console.WriteLine("  " + Describe(_file));
            }
            else if (changed != null)
                Console.WriteLine("  done: [" + string.Join(", ", changed.SuccessfulItems) + "], failed: [" + string.Join(", ", changed.FailedItems) + "]");
            else if (result is List<WildcatContact>)
                ((List<WildcatContact>)result).ForEach(c => Console.WriteLine("  " + c.FirstName + " " + c.LastName + " <" + c.PrimaryEmailAddress + "> (" + c.ContactRefId + ")"));
            else if (result is List<WildcatAccountUser>)
                ((List<WildcatAccountUser>)result).ForEach(u => Console.WriteLine("  " + Describe(u) + ", " + u.AccountRole + ", invitation " + u.InvitationStatus));
            else
                Console.WriteLine("  ok");
            Next();
        }

        static string Describe(WildcatUser user)
        {
            return user.DisplayName + " <" + user.EmailAddress + "> (" + user.UserRefId + ", " + user.UserStatus + ")";
        }

        static string Describe(WildcatFile file)
        {
            // Dates print as 24-hour yyyy-MM-dd HH:mm:ss; the deleted and checked-out parts appear
            // only when those flags are set.
            return file.Id + " \"" + file.Name + "\" in " + file.Path + " (" + file.ParentId + "), modified by " + file.ModifiedBy
                + " " + file.ModifiedDate.ToString("yyyy-MM-dd HH:mm:ss") + (file.SoftDeleted ? ", deleted" : "")
                + (file.CheckedOut ? ", checked out by " + file.CheckedOutBy + " " + file.CheckedOutDate.ToString("yyyy-MM-dd HH:mm:ss") : "");
        }

        public void OnAuthenticated(string sessionId)
        {
            Console.WriteLine("(notification: authenticated again, session " + sessionId + ")");
        }

        public void OnReconnecting()
        {
            Console.WriteLine("(notification: session expired, reconnecting)");
        }

        public void OnFailedToReauthenticate()
        {
            Console.WriteLine("(notification: could not authenticate again)");
        }

        sealed class Callback : RestRequestCallback
        {
            readonly WildcatExample _example;
            readonly string _step;

            public Callback(WildcatExample example, string step)
            {
                _example = example;
                _step = step;
            }

            public override void OnRequestComplete()
            {
                _example.Completed(_step, Result);
            }

            public override void OnRequestFailed(IRestRequestError errorInfo, bool retrying)
            {
                Console.WriteLine(_step + ": failed, HTTP " + (int)errorInfo.HttpStatusCode + ", service code " + errorInfo.WildcatStatusCode
                    + (errorInfo.Exception != null ? ", " + errorInfo.Exception.Message : "") + (retrying ? "; retrying" : ""));
                // A failure marked as retrying is only printed; one without a retry stops the run
                // with exit code 1.
                if (!retrying)
                    _example.Stop(1);
            }
        }
    }
}
