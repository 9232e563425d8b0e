// Stand-in for the mail component library the Security programs were written against.
using System;

namespace MailBee
{
	[Flags]
	public enum AuthenticationMethods
	{
		None = 0,
		Regular = 1,
		SaslLogin = 2,
		SaslPlain = 4,
		SaslCramMD5 = 8,
		SaslNtlm = 16,
		Login = Regular,
		LoginAllSecure = SaslCramMD5 | SaslNtlm,
		All = Regular | SaslLogin | SaslPlain | SaslCramMD5 | SaslNtlm,
		/// <summary>The strongest method the server offers.</summary>
		Auto = 32
	}

	[Flags]
	public enum AuthenticationOptions
	{
		None = 0,
		PreferSimpleMethods = 1,
		AllowCleartextPasswords = 2,
		AllowAlternativeUserName = 4
	}

	[Flags]
	public enum LogFormatOptions
	{
		None = 0,
		AddContextInfo = 1
	}
}
