/*
 * Manifest resource names for logo images, each built by adding a file name to the shared logos
 * prefix.
 */
using System;
using TorvoZo.Resources;

namespace TorvoZo.Resources.Flexible
{
    public static class Logo
    {
        #region CONSTANTS
        private const String KEY = "TorvoZo.Resources.Flexible.Logos.";
        #endregion

        public const String FlexibleCash = KEY + "FlexibleCash.png";
        public const String FlexibleLogic = KEY + "FlexibleLogic.png";
    }
}
