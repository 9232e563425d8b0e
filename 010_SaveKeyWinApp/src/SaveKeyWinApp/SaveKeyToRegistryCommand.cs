using MailBee.SaveKeyLib;

namespace SaveKeyWinApp
{
	/// <summary>
	/// The concreat command for saving keys to registry.
	/// Check every key in the array and sets it to the registry.
	/// </summary>
	public class SaveKeyToRegistryCommand : Command
	{
		private ProductInfo[] _saveInfo = new ProductInfo[0];
		
		public SaveKeyToRegistryCommand(ProductInfo[] infos)
		{
			_saveInfo = infos;
		}	
		public override void Execute(bool tryWow)
		{
			if(_saveInfo == null)
				return;

			foreach(ProductInfo pi in _saveInfo)
			{
				if(pi.typeFullName != null)
				{
					SaveLicenseKeyToRegistryCommand cmd = new SaveLicenseKeyToRegistryCommand(pi.licenseKey, pi.typeFullName);
					cmd.Execute(true);
				}
			}
		}
	}
}
