/*
 * Holds the fixed names of two embedded PNG logo resources for People Cash; both names begin with
 * the same namespace prefix that KEY stores.
 */
using System;

namespace TorvoZo.Resources.People
{
    public static class Logo
    {
        #region key

        private const String KEY = "TorvoZo.Resources.People.Logos.";

        #endregion

        #region People Cash

        public const String
            PeopleCash16 = "TorvoZo.Resources.People.Logos.PeopleCash_16.png";

        public const String
            PeopleCash32 = "TorvoZo.Resources.People.Logos.PeopleCash_32.png";

        #endregion
    }
}
