/*
 * Sends the login window's down-time request and login request over the connection the constructor
 * sets up, and checks the answers the running server gives for the demo user.
 */
using System;
using NetworkComm;
using Xunit;

namespace CsTests.NetworkCommTests
{
    /// <summary>
    /// The requests of the login window before and at the login, against the running stand-in
    /// server.
    /// </summary>
    [Collection("SipServer")]
    public class RequestTests
    {
        public RequestTests(SipServerFixture fx)
        {
            // This runs before every test, as xUnit makes a new instance per test; msg holds the
            // reason if it fails.
            string msg = "";
            Assert.True(VelneZa.SimpleInterface.InitServer(ref msg), msg);
        }

        [Fact]
        public void ConnectionTestReadsThePlannedDownTimes()
        {
            GetDownTimeResponse response = GetDownTimeRequest.Send(out string err);
            Assert.Equal("", err);
            var downTime = Assert.Single(response.DownTimes);
            Assert.Equal("Planned maintenance", downTime.Information);
            Assert.Equal(TimeSpan.FromHours(3), downTime.End - downTime.Start);
            Assert.False(downTime.IsUpdate);
        }

        [Fact]
        public void LoginRequestGivesTheUsersIdOrNoneForAWrongPassword()
        {
            var args = new LoginArguments { userName = "demo", password = "demo", clientVersion = new Version(1, 2, 3, 4) };
            Assert.Equal(1, LoginRequest.Send(args).UserId);
            args.password = "wrong";
            // A wrong password is answered with UserId 0, not with an exception.
            Assert.Equal(0, LoginRequest.Send(args).UserId);
        }
    }
}
