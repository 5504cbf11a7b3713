/*
 * Builds a login request as an XML "info" table holding one row with the credentials, the packed
 * client version and the option flags. It sends this to the server's user/password login endpoint
 * and reads the user id from the first row of the reply's "result" table.
 */
using System;
using Manager = Common.Data.XML.Manager;

namespace NetworkComm
{
    public class LoginArguments
    {
        public string userName;
        public string password;
        public Version clientVersion;
        public bool getaddinfo = true;
        public string osLanguage = "";
        public bool loadProjects = true;
    }

    public class LoginResult
    {
        public long UserId;
        public bool SearchHistoryMigrationRunning;
        public bool Success;
    }

    public class LoginRequest
    {
        private LoginRequest()
        { }

        private static string GetRequestStr(LoginArguments arg)
        {
            Manager xml = new Manager();
            xml.AddTable("info");
            xml.AddNew();
            xml.set_ValStr("usrnme", arg.userName);
            xml.set_ValStr("pw", arg.password);
            xml.set_ValNum("inavvsn", arg.clientVersion.Major*1000000 + arg.clientVersion.Minor*10000 + arg.clientVersion.Build*100 + arg.clientVersion.Revision);
            xml.set_ValBool("getaddinfo", arg.getaddinfo);
            xml.set_ValStr("osLanguage", arg.osLanguage);
            xml.set_ValBool("loadprojects", arg.loadProjects);
            return xml.Source;
        }

        public static LoginResult Send(LoginArguments arg)
        {
            LoginResult loginResult = new LoginResult();

            string retXml = VelneZa.SimpleInterface.GetServerResponse(VelneZa.ServerObject.Type.Desktop_Login_UserPwd, GetRequestStr(arg));
            return ParseResult(retXml);
        }

        public static LoginResult ParseResult(string retXml)
        {
            LoginResult loginResult = new LoginResult();
            Manager retXmlReader = new Manager(retXml);
            // Only UserId is filled, and only when a "result" table with at least one row exists;
            // otherwise UserId stays 0 and the other fields keep their defaults.
            if(retXmlReader.SetTable("result") && retXmlReader.Next())
            {
                loginResult.UserId = retXmlReader.get_ValNum("usrid");
            }
            return loginResult;
        }
    }
}
