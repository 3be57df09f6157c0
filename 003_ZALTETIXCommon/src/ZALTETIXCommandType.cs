namespace ZALTETIX.Common
{
	/// <summary>
	/// Command names as they stand; values follow declaration order.
	/// </summary>
	public enum ZALTETIXCommandType 
	{	VER, INS, UPD, DEL, SEL, INR, UPR, DER, SER, CLR, RPT, BYE, SQL, URG };

}
