// Stand-in for the mail component library the Security programs were written against.
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;

namespace MailBee.Security
{
	/// <summary>An X.509 certificate; this part holds what a TLS server certificate needs.</summary>
	public partial class Certificate
	{
		private readonly SslPolicyErrors sslErrors;

		internal Certificate(X509Certificate2 x509)
		{
			X509 = x509;
		}

		/// <summary>A server certificate with the errors the TLS handshake saw (a host name mismatch).</summary>
		internal Certificate(X509Certificate2 x509, SslPolicyErrors errors) : this(x509)
		{
			sslErrors = errors;
		}

		internal X509Certificate2 X509 { get; }

		public string IssuedTo { get { return X509.GetNameInfo(X509NameType.SimpleName, false); } }
		public string IssuedBy { get { return X509.GetNameInfo(X509NameType.SimpleName, true); } }
		public System.DateTime ValidToDate { get { return X509.NotAfter; } }

		/// <summary>Builds the chain to a trusted root of this machine and names what is wrong.</summary>
		public CertificateValidationFlags Validate()
		{
			CertificateValidationFlags flags = CertificateValidationFlags.None;
			if ((sslErrors & SslPolicyErrors.RemoteCertificateNameMismatch) != 0)
				flags |= CertificateValidationFlags.NameMismatch;
			using (var chain = new X509Chain())
			{
				chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck;
				if (chain.Build(X509))
					return flags;
				foreach (X509ChainStatus status in chain.ChainStatus)
					flags |= ToFlag(status.Status);
			}
			return flags == CertificateValidationFlags.None ? CertificateValidationFlags.OtherError : flags;
		}

		private static CertificateValidationFlags ToFlag(X509ChainStatusFlags status)
		{
			switch (status)
			{
				case X509ChainStatusFlags.NoError: return CertificateValidationFlags.None;
				case X509ChainStatusFlags.NotTimeValid: return CertificateValidationFlags.NotTimeValid;
				case X509ChainStatusFlags.Revoked: return CertificateValidationFlags.Revoked;
				case X509ChainStatusFlags.NotSignatureValid: return CertificateValidationFlags.InvalidSignature;
				case X509ChainStatusFlags.NotValidForUsage: return CertificateValidationFlags.InvalidUsage;
				case X509ChainStatusFlags.UntrustedRoot: return CertificateValidationFlags.UntrustedRoot;
				case X509ChainStatusFlags.PartialChain: return CertificateValidationFlags.PartialChain;
				default: return CertificateValidationFlags.OtherError;
			}
		}
	}
}
