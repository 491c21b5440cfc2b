namespace NE107Communication
{
	/// <summary>
	/// State of the status read, as the state machine hands it to its control.
	/// </summary>
	public enum StatusState
	{
		OFFLINE,
		READING,
		UPDATED,
		FAILED
	}
}
