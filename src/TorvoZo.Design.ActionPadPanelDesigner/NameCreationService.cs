/*
 * Gives the designer names for new components and checks names entered by the user. A generated
 * name is the type name with its leading capitals lower-cased plus the lowest free number; a valid
 * name is made of letters and digits and starts with a letter.
 */
using System;
using System.ComponentModel.Design.Serialization;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace TorvoZo.Design.ActionPadPanelDesigner {
    #region NameCreationService
    ///<summary>
    /// The name creation service for the vs-designer.
    ///</summary>
    class NameCreationService : INameCreationService {
        #region Constructors
        ///<summary>
        /// With no parameters
        ///</summary>
        internal NameCreationService() { }
        #endregion

        #region implementation of INameCreationService
        /// <summary>
        /// Lower-cases the leading capitals up to the last one before a lowercase letter, then
        /// copies the rest unchanged: ActionButton gives actionButton, and XMLReader gives
        /// xmlReader. The loop then takes the first number from 1 that no component in the
        /// container uses, so actionButton2 follows an existing actionButton1.
        /// </summary>
        public string CreateName(IContainer container, Type dataType) {
            string typeName = dataType.Name;
            StringBuilder nameBuilder = new StringBuilder(typeName.Length);
            for (int i = 0; i < typeName.Length; i++) {
                if (char.IsUpper(typeName[i])) {
                    if (i == 0 || i == typeName.Length - 1 || char.IsUpper(typeName[i + 1])) {
                        nameBuilder.Append(char.ToLower(typeName[i]));
                        continue;
                    }
                }
                nameBuilder.Append(typeName.Substring(i));
                break;
            }

            int index;
            for(index = 1; container.Components[nameBuilder.ToString() + index] != null; index++) { 
            }

            return nameBuilder.ToString() + index;
        }

        public bool IsValidName(string name) {
            if (name == null) {
                return false;
            }

            // The first character must be a letter, and the loop admits only letters and digits,
            // so underscores and other symbols are rejected anywhere in the name.
            if ((name.Length == 0) || !char.IsLetter(name, 0) || name.StartsWith("_")) {
              return false;
            }

            for (int i = 0; i < name.Length; i++) {
                if (!char.IsLetterOrDigit(name, i)) {
                    return false;
                }
            }

            return true;
        }

        public void ValidateName(string name) {
            if (!IsValidName(name)) {
                throw new ArgumentException("The name '" + name + "' is invalid.", "Name");
            }
        }
        #endregion
    }
    #endregion
}
