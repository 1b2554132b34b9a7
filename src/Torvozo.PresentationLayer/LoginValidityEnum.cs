/*
 * Lists the login check outcomes as int values 0 to 3, in declaration order.
 */
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;


namespace Torvozo.PresentationLayer
{
    #region ENUMERATOR
	#region LoginValidityEnum
    public enum LoginValidityEnum : int
    {
        /// <summary>
        /// Value 0, so also the default of an unset field of this enum type.
        /// </summary>
        LoginIsValid,
        UserIsNotValid,
        UserPasswordIsNotValid,
        MustChangeUserPassword,
    }
    #endregion LoginValidityEnum
    #endregion ENUMERATOR
}
