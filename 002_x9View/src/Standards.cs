using System;

namespace x9View
{
	public static class Standards
	{
		/// <summary>
		/// True for the UCD family (X9.100-187 with its FRB, Viewpointe, Endpoint and SVPCO forms).
		/// </summary>
		public static bool IsUCD(StandardsVersion version)
		{
			switch (version)
			{
				case StandardsVersion.UCD:
				case StandardsVersion.UCD_FRB:
				case StandardsVersion.UCD_Viewpointe:
				case StandardsVersion.UCD_Endpoint:
				case StandardsVersion.UCD_SVPCO:
					return true;
			}
			return false;
		}
	}
}
