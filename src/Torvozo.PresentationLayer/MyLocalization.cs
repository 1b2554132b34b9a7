/*
 * Builds a file name from the executing assembly's simple name followed by ".mdb".
 */
using System;
using System.Reflection;

namespace Torvozo.PresentationLayer {

	internal static class MyLocalization {
		public static String MdbFileName {
			get { return Assembly.GetExecutingAssembly().GetName().Name + ".mdb"; }
		}
	}
}
