/*
 * Asks the server for its scheduled down times and turns each child element of the XML reply's
 * root into a ServerDownTime, collected in a GetDownTimeResponse. When the call fails it returns
 * null and passes the server's reply text back through errMsg.
 */
using System;
using System.Collections.Generic;

using BusinessLogic;

namespace NetworkComm
{
	public class GetDownTimeResponse
	{
		public List<ServerDownTime> DownTimes;

		public GetDownTimeResponse()
		{
			DownTimes = new List<ServerDownTime>();
		}
	}

	public class GetDownTimeRequest
	{
		private GetDownTimeRequest()
		{ }

		public static GetDownTimeResponse Send(out string errMsg)
		{
			errMsg = "";
			string response = "";
			int returnCode = 0;
			GetDownTimeResponse retVal = null;

			// The flag is set only for this one call and is cleared again afterwards on both the
			// success and the failure branch.
			VelneZa.SimpleInterface.m_bInitialServerRequest = true;
			if (VelneZa.SimpleInterface.ExecuteProcess
				(VelneZa.ServerObject.Type.Get_ServerDownTime_WebService, "", ref response,
				ref returnCode, false, false))
			{
				retVal = new GetDownTimeResponse();
				System.Xml.XmlDocument document = new System.Xml.XmlDocument();
				document.LoadXml(response);

				if (document.DocumentElement.ChildNodes.Count > 0)
				{
					foreach(System.Xml.XmlNode node in document.DocumentElement.ChildNodes)
					{
						ServerDownTime newDowntime = ServerDownTime.ServerDownTimeConverter.FromXml(node);
						retVal.DownTimes.Add(newDowntime);
					}
				}
			}
			else
			{
				errMsg = response;
			}
			VelneZa.SimpleInterface.m_bInitialServerRequest = false;

			return retVal;
		}
	}

}
