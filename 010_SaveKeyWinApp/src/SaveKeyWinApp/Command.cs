namespace SaveKeyWinApp
{
	/// <summary>
	/// Base command. All concreat commands inherits this class.
	/// XyzCommand.Execute()
	/// </summary>
	public abstract class Command
	{
		public abstract void Execute(bool tryWow);
	}
}
