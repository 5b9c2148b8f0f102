/*
 * Drives the Wildcat REST client end to end against an in-process Server on one loopback port
 * chosen per run. Each test's constructor starts that server and, on the shared UiThread, installs
 * a Notifications recorder and sets the resender. Each request is started there by Send and
 * awaited through a Callback, whose event is set on completion or on a final failure. Callback
 * also keeps every retrying failure, so tests can check reconnects and resends. Success turns a
 * failed callback into an assertion message before casting its result, and Dispose stops the
 * server after each test.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using Elnerex.Wildcat.RestClient;
using WildcatServer;
using Xunit;

namespace ElnerexWildcatRestClient.Tests
{
    // The real client against the stand-in service (stubs/WildcatServer), started afresh for each test on one free
    // loopback port. The client sends from Windows Forms timers and answers on the thread that runs them, so every
    // call is made on one thread with a message loop (needs an X display: xvfb-run).
    public class WildcatClientTests : IClassFixture<WildcatClientTests.UiThread>, IDisposable
    {
        /// <summary>
        /// Chosen once when the class is first used, so every test and every restarted server share
        /// the same Port and Url.
        /// </summary>
        static readonly int Port = FreePort();
        static readonly string Url = "http://127.0.0.1:" + Port + "/";

        readonly UiThread _ui;
        /// <summary>
        /// xUnit builds a new instance per test, so each test gets its own Server and its own
        /// notification list.
        /// </summary>
        readonly Server _server = new Server();
        readonly List<string> _notifications = new List<string>();

        public WildcatClientTests(UiThread ui)
        {
            _ui = ui;
            _server.Start(Port);
            OnUi(() =>
            {
                // The client is shared through RestAccessManager, so each test replaces its
                // notification sink with one that writes to this instance's list.
                Client.RestClientNotifications = new Notifications(_notifications);
                Client.ConfigureRestRequestsResender(50, false);
            });
        }

        public void Dispose()
        {
            _server.Stop();
        }

        /// <summary>
        /// Every access goes through RestAccessManager.GetManager(), so all tests share one client
        /// and its connection state; tests needing a session call Connect first.
        /// </summary>
        static WildcatClient Client
        {
            get { return RestAccessManager.GetManager().WildcatClient; }
        }

        [Fact]
        public void ConnectThenUserAccountAndContactRequests()
        {
            // Connect is expected to return the user, a non-empty session id and exactly one
            // account mapped to its role.
            var connected = Success<WildcatConnectRequest.RequestResults>(Connect("secret"));
            Assert.Equal("ann@example.com", connected.User.EmailAddress);
            Assert.False(string.IsNullOrEmpty(connected.MjSessionId));
            var account = connected.Accounts.Single();
            Assert.Equal("Team", account.Key.AccountName);
            Assert.Equal("account_administration", account.Value);

            Assert.Equal("Bob Kim", Success<WildcatUser>(Send(cb => new WildcatGetUserRequest(cb).Execute("u2"))).DisplayName);
            Assert.Equal("Team maps", Success<WildcatAccount>(Send(cb => new WildcatGetAccountRequest(cb).Execute("a1"))).Description);
            var users = Success<List<WildcatAccountUser>>(Send(cb => new WildcatGetAccountUsersRequest(cb).Execute("a1", "read_write")));
            Assert.Equal(new[] { "bob@example.com read_write" }, users.Select(u => u.EmailAddress + " " + u.AccountRole));
            var contacts = Success<List<WildcatContact>>(Send(cb => new WildcatGetContactsRequest(cb).Execute()));
            Assert.Equal(new[] { "c1 Carol Diaz carol@example.com", "c2 Dan Ng dan@example.com" },
                contacts.Select(c => c.ContactRefId + " " + c.FirstName + " " + c.LastName + " " + c.PrimaryEmailAddress));
            // The same id is passed for both arguments; the map limit is expected not to be
            // reached.
            Assert.False(Success<bool>(Send(cb => new WildcatGetMapLimitReachedRequest(cb).Execute("a1", "a1"))));
        }

        [Fact]
        public void FileRequests()
        {
            Connect("secret");
            var files = Success<List<WildcatFile>>(Send(cb => new WildcatGetFileListRequest(cb).Execute("a1")));
            Assert.Equal(new[] { "f1", "f2", "f3" }, files.Select(f => f.Id));
            WildcatFile file = Success<WildcatFile>(Send(cb => new WildcatGetFileRequest(cb).Execute("f1")));
            Assert.Equal("Project plan.mmap", file.Name);
            Assert.True(file.CheckedOut);
            Assert.Equal("u1", file.CheckedOutBy);
            // The check-out date is expected to be near the current UTC time: between five minutes
            // ago and one minute ahead.
            Assert.InRange(file.CheckedOutDate, DateTime.UtcNow.AddMinutes(-5), DateTime.UtcNow.AddMinutes(1));
            // "PLAN" matches "Project plan.mmap" and "Budget plan.mmap" but not f3, so search is
            // expected to ignore case.
            Assert.Equal(new[] { "f1", "f2" }, Success<List<WildcatFile>>(Send(cb => new WildcatSearchFilesRequest(cb).Execute("a1", "PLAN"))).Select(f => f.Id));

            // Quotes and a backslash in the new name must come back unchanged through the request
            // and the response.
            Assert.Equal("Plan \"A\" \\ B.mmap", Success<WildcatFile>(Send(cb => new WildcatRenameFileRequest(cb).Execute("f1", "Plan \"A\" \\ B.mmap"))).Name);
            Assert.False(Success<WildcatFile>(Send(cb => new WildcatUndoCheckOutRequest(cb).Execute("f1"))).CheckedOut);
            // Checking in with true still returns the renamed file, and no longer checked out.
            file = Success<WildcatFile>(Send(cb => new WildcatCheckInFileRequest(cb).Execute("f1", true)));
            Assert.Equal("Plan \"A\" \\ B.mmap", file.Name);
            Assert.False(file.CheckedOut);
        }

        [Fact]
        public void RecordRequestsMoveCopyDeleteAndRestore()
        {
            Connect("secret");
            // Copying into folder "archive" is expected to give exactly one new file with a fresh
            // id, path /Archive and parent archive.
            var copies = Success<List<WildcatFile>>(Send(cb => new WildcatCopyRecordsRequest(cb).Execute("f2", "Budget copy.mmap", "archive")));
            WildcatFile copy = copies.Single();
            Assert.NotEqual("f2", copy.Id);
            Assert.Equal("Budget copy.mmap /Archive archive", copy.Name + " " + copy.Path + " " + copy.ParentId);
            // Move reports success with a null result.
            Assert.Null(Success<object>(Send(cb => new WildcatMoveRecordsRequest(cb).Execute(new List<string> { "f3" }, null, "archive"))));
            // The archive listing is expected in this order: the moved f3 before the copy.
            Assert.Equal(new[] { "f3 Notes.mmap", copy.Id + " Budget copy.mmap" }, ListNames("archive", false));

            // Delete is soft: f1 leaves the normal listing but still shows, marked " deleted",
            // when showDeleted is true.
            Assert.Null(Success<object>(Send(cb => new WildcatDeleteFileRequest(cb).Execute("f1"))));
            Assert.Equal(new[] { "f2 Budget plan.mmap" }, ListNames("a1", false));
            Assert.Equal(new[] { "f1 Project plan.mmap deleted", "f2 Budget plan.mmap" }, ListNames("a1", true));

            // Batch results are per item: f2 succeeds while the unknown "nope" lands in
            // FailedItems without failing the whole request.
            var deleted = Success<WildcatDeleteRecordsRequestBase.RequestResults>(Send(cb => new WildcatDeleteRecordsRequest(cb).Execute(new List<string> { "f2", "nope" })));
            Assert.Equal(new[] { "f2" }, deleted.SuccessfulItems);
            Assert.Equal(new[] { "nope" }, deleted.FailedItems);
            // f1 and f2 come back; f3, which this test never deleted, is reported as failed.
            var undeleted = Success<WildcatDeleteRecordsRequestBase.RequestResults>(Send(cb => new WildcatUndeleteRecordsRequest(cb).Execute(new List<string> { "f1", "f2", "f3" })));
            Assert.Equal(new[] { "f1", "f2" }, undeleted.SuccessfulItems);
            Assert.Equal(new[] { "f3" }, undeleted.FailedItems);
            Assert.Equal(new[] { "f1 Project plan.mmap", "f2 Budget plan.mmap" }, ListNames("a1", false));

            // Destroy removes the copy for good: even with deleted files shown, the archive lists
            // only f3.
            Assert.Null(Success<object>(Send(cb => new WildcatDestroyRecordsRequest(cb).Execute(new List<string> { copy.Id }))));
            Assert.Equal(new[] { "f3 Notes.mmap" }, ListNames("archive", true));
        }

        [Fact]
        public void UnknownIdFailsWithTheServiceCodeAndNoRetry()
        {
            Connect("secret");
            // A 404 carrying the service's UnknownId code is final: the callback sees no retrying
            // failure before the error.
            Callback callback = Send(cb => new WildcatGetFileRequest(cb).Execute("nope"));
            Assert.False(callback.IsSuccessful);
            Assert.Empty(callback.Retries);
            Assert.Equal(HttpStatusCode.NotFound, callback.Error.HttpStatusCode);
            Assert.Equal(Server.UnknownId, callback.Error.WildcatStatusCode);
        }

        [Fact]
        public void ExpiredOrEndedSessionReconnectsAndResends()
        {
            Connect("secret");
            // ExpireSessions makes the next request fail with InvalidSession, once, as a retrying
            // failure; the client then reconnects and resends, so the same callback ends with all
            // three files.
            _server.ExpireSessions();
            Callback callback = Send(cb => new WildcatGetFileListRequest(cb).Execute("a1"));
            Assert.Equal(3, Success<List<WildcatFile>>(callback).Count);
            Assert.Equal(Server.InvalidSession, callback.Retries.Single().WildcatStatusCode);
            // One reconnect adds two notifications in order: "reconnecting", then "authenticated "
            // with the new session id.
            Assert.Equal(2, _notifications.Count);
            Assert.Equal("reconnecting", _notifications[0]);
            Assert.StartsWith("authenticated ", _notifications[1]);

            Assert.Null(Success<object>(Send(cb => Client.Disconnect(cb))));
            // After Disconnect the request first gets a retrying 401, then reconnects the same
            // way, which adds two more notifications for four in all.
            callback = Send(cb => new WildcatGetUserRequest(cb).Execute("u1"));
            Assert.Equal("Ann Lee", Success<WildcatUser>(callback).DisplayName);
            Assert.Equal(HttpStatusCode.Unauthorized, callback.Retries.Single().HttpStatusCode);
            Assert.Equal(4, _notifications.Count);
        }

        [Fact]
        public void ConnectIsResentOnceTheServerCanBeReached()
        {
            _server.Stop();
            // Retried runs inside the first retrying OnRequestFailed and restarts the server
            // there, so exactly one resend is expected, and it succeeds.
            var callback = new Callback { Retried = () => _server.Start(Port) };
            Success<WildcatConnectRequest.RequestResults>(Send(cb => Client.Connect(Url, "ann@example.com", "secret", cb), callback));
            Assert.Equal(1, callback.ResendAttempts);
            // The retried error is the connect failure from the stopped server, kept as a
            // WebException.
            var error = Assert.IsType<WebException>(callback.Retries.Single().Exception);
            Assert.Equal(WebExceptionStatus.ConnectFailure, error.Status);
            Assert.Equal("Ann", Success<WildcatUser>(Send(cb => new WildcatGetUserRequest(cb).Execute("u1"))).FirstName);
        }

        [Fact]
        public void WrongPasswordFailsAndDropsTheConnection()
        {
            // A wrong password is final, with no retries; afterwards HttpClient is null.
            Callback callback = Connect("wrong");
            Assert.False(callback.IsSuccessful);
            Assert.Empty(callback.Retries);
            Assert.Equal(HttpStatusCode.Unauthorized, callback.Error.HttpStatusCode);
            Assert.Equal(Server.WrongPassword, callback.Error.WildcatStatusCode);
            Assert.Null(Client.HttpClient);
            // Starts true so the assert passes only if Execute really returned false, that is, the
            // request is not sent without a connection.
            bool sent = true;
            OnUi(() => sent = new WildcatGetFileRequest(new Callback()).Execute("f1"));
            Assert.False(sent);
        }

        Callback Connect(string password)
        {
            return Send(cb => Client.Connect(Url, "ann@example.com", password, cb));
        }

        IEnumerable<string> ListNames(string folder, bool showDeleted)
        {
            // Each file becomes "id name", with " deleted" added for soft-deleted ones, in the
            // order the server returns them.
            return Success<List<WildcatFile>>(Send(cb => new WildcatGetFileListRequest(cb).Execute(folder, showDeleted)))
                .Select(f => f.Id + " " + f.Name + (f.SoftDeleted ? " deleted" : ""));
        }

        static T Success<T>(Callback callback)
        {
            // The message carries the HTTP and service codes and any exception, so a failing test
            // shows why; the cast fails if the result is of another type.
            Assert.True(callback.IsSuccessful, callback.Error == null ? "" : callback.Error.HttpStatusCode + " " + callback.Error.WildcatStatusCode + " " + callback.Error.Exception);
            return (T)callback.Result;
        }

        // Starts a request on the UI thread and waits for its end.
        Callback Send(Func<RestRequestCallback, bool> start, Callback callback = null)
        {
            callback = callback ?? new Callback();
            bool sent = false;
            OnUi(() => sent = start(callback));
            Assert.True(sent, "not sent");
            // Done is set either by completion or by a final failure, so the wait ends on both
            // outcomes; the 10 s bound turns a hang into a failed assert.
            Assert.True(callback.Done.Wait(10000), "no answer within 10 s");
            return callback;
        }

        // Runs the action on the UI thread and waits for it (bounded).
        void OnUi(Action action)
        {
            Exception failure = null;
            var done = new ManualResetEventSlim();
            // Post queues the action on the message loop; exceptions are caught there and rethrown
            // here, wrapped, so they fail the test without ending the loop.
            _ui.Context.Post(_ =>
            {
                try
                {
                    action();
                }
                catch (Exception e)
                {
                    failure = e;
                }
                done.Set();
            }, null);
            Assert.True(done.Wait(10000), "the UI thread does not answer");
            if (failure != null)
                throw new InvalidOperationException("failed on the UI thread", failure);
        }

        static int FreePort()
        {
            // Port 0 lets the system pick a free loopback port; the listener is stopped at once so
            // the server can bind that port.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        // The thread with a message loop that the client runs on, one for all the tests; its loop ends with them,
        // so that no client timer still ticks there when the test domain is unloaded.
        public sealed class UiThread : IDisposable
        {
            readonly Thread _thread;

            public UiThread()
            {
                Exception failure = null;
                var ready = new ManualResetEventSlim();
                _thread = new Thread(() =>
                {
                    try
                    {
                        // Created on the new thread, so whatever is posted to it runs on this
                        // thread's message loop.
                        Context = new WindowsFormsSynchronizationContext();
                        SynchronizationContext.SetSynchronizationContext(Context);
                        RestAccessManager.GetManager(); // its timers tick on this thread
                    }
                    catch (Exception e)
                    {
                        failure = e;
                    }
                    // Signalled even on failure so the constructor need not wait the full 30 s;
                    // the loop starts only if setup worked.
                    ready.Set();
                    if (failure == null)
                        Application.Run();
                });
                // A background thread does not keep the process alive if its loop never ends.
                _thread.IsBackground = true;
                _thread.Start();
                Assert.True(ready.Wait(30000), "the UI thread does not start (does the X display answer?)");
                if (failure != null)
                    throw new InvalidOperationException("the UI thread failed to start", failure);
            }

            /// <summary>
            /// Set on the loop thread before ready is signalled, so it is available once the
            /// constructor returns.
            /// </summary>
            public SynchronizationContext Context { get; private set; }

            public void Dispose()
            {
                // ExitThread has to run on the loop's own thread, hence the Post; Join then waits
                // for Application.Run to return.
                Context.Post(_ => Application.ExitThread(), null);
                Assert.True(_thread.Join(10000), "the UI thread does not end");
            }
        }

        sealed class Callback : RestRequestCallback
        {
            /// <summary>
            /// Set once per request, on completion or on a failure that will not be retried.
            /// </summary>
            public readonly ManualResetEventSlim Done = new ManualResetEventSlim();
            public readonly List<IRestRequestError> Retries = new List<IRestRequestError>();
            public IRestRequestError Error;
            public Action Retried;

            public override void OnRequestComplete()
            {
                Done.Set();
            }

            /// <summary>
            /// A retrying failure is only recorded; Retried, if set, runs for the first such
            /// failure and is then cleared, so later retries do not run it again.
            /// </summary>
            public override void OnRequestFailed(IRestRequestError errorInfo, bool retrying)
            {
                if (!retrying)
                {
                    Error = errorInfo;
                    Done.Set();
                    return;
                }
                Retries.Add(errorInfo);
                if (Retried != null)
                    Retried();
                Retried = null;
            }
        }

        /// <summary>
        /// Turns each client notification into a string in the test's list, so tests can check
        /// their order and count.
        /// </summary>
        sealed class Notifications : IWildcatClientNotifications
        {
            readonly List<string> _log;

            public Notifications(List<string> log)
            {
                _log = log;
            }

            public void OnAuthenticated(string sessionId)
            {
                _log.Add("authenticated " + sessionId);
            }

            public void OnReconnecting()
            {
                _log.Add("reconnecting");
            }

            public void OnFailedToReauthenticate()
            {
                _log.Add("failed to authenticate again");
            }
        }
    }
}
