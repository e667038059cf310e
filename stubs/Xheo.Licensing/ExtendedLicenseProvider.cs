// Stand-in for the Xheo.Licensing package, which no package registry serves. It is not the real
// licensing product: its ExtendedLicenseProvider grants no licence, ever. It holds no key, file,
// setting or date that lets anything pass, so every licensed component refuses to be constructed.
using System;
using System.ComponentModel;

namespace Xheo.Licensing
{
	/// <summary>
	/// Licence provider that refuses every licence.
	/// </summary>
	public class ExtendedLicenseProvider : LicenseProvider
	{
		/// <summary>
		/// Throws a LicenseException where exceptions are allowed, else returns null.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			if (allowExceptions)
				throw new LicenseException(type, instance, "No licence is granted for " + type.FullName + ".");
			return null;
		}
	}
}
