/*
 * Turns key presses in the design view into designer commands. The constructor fills a table that
 * maps key combinations to CommandIDs. PreFilterMessage runs in the message loop before dispatch;
 * it looks up each key-down and hands the matching command to the host's GlobalInvoke. Messages
 * are intercepted only while the host's view exists and has focus; otherwise they pass through
 * untouched.
 */
using System;

using System.ComponentModel.Design;

using System.Collections;

using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace TorvoZo.Design.ActionPadPanelDesigner {
	internal class MessageFilter : IMessageFilter{
		
		internal MessageFilter(ActionPadPanelDesignerHost designerHost){
			if(designerHost == null){
				throw new ArgumentNullException("designerHost", "designer host must not be null");
			}
			this._designerHost = designerHost;
			
			// Keys are stored as combined flag values of key code plus modifier bits, the same
			// form PreFilterMessage builds, so only the resulting number matters for a match.
			// Hashtable.Add throws on a repeated key, so each combination may appear once.
			this._keyTable.Add(Keys.Up, 						MenuCommands.KeyMoveUp);
			this._keyTable.Add(Keys.Down, 						MenuCommands.KeyMoveDown);
			this._keyTable.Add(Keys.Right, 						MenuCommands.KeyMoveRight);
			this._keyTable.Add(Keys.Left, 						MenuCommands.KeyMoveLeft);
			
			this._keyTable.Add(Keys.Control | Keys.Space | Keys.MButton | Keys.RButton, 						MenuCommands.KeyNudgeUp);
			this._keyTable.Add(Keys.Control | Keys.Space | Keys.Back, 						MenuCommands.KeyNudgeDown);
			this._keyTable.Add(Keys.Control | Keys.Space | Keys.LButton | Keys.MButton | Keys.RButton, 						MenuCommands.KeyNudgeRight);
			this._keyTable.Add(Keys.Control | Keys.Space | Keys.MButton | Keys.LButton, 						MenuCommands.KeyNudgeLeft);
			
			this._keyTable.Add(Keys.Shift | Keys.Space| Keys.MButton | Keys.RButton, 						MenuCommands.KeySizeHeightDecrease);
			this._keyTable.Add(Keys.Shift | Keys.Space| Keys.Back, 						MenuCommands.KeySizeHeightIncrease);
			this._keyTable.Add(Keys.Shift | Keys.Space| Keys.LButton | Keys.MButton | Keys.RButton, 						MenuCommands.KeySizeWidthIncrease);
			this._keyTable.Add(Keys.Shift | Keys.Space| Keys.MButton | Keys.LButton, 						MenuCommands.KeySizeWidthDecrease);
			
			this._keyTable.Add(Keys.Control | Keys.Shift | Keys.Space| Keys.MButton | Keys.RButton, 						MenuCommands.KeyNudgeHeightDecrease);
			this._keyTable.Add(Keys.Control | Keys.Shift | Keys.Space| Keys.Back, 						MenuCommands.KeyNudgeHeightIncrease);
			this._keyTable.Add(Keys.Control | Keys.Shift | Keys.Space| Keys.LButton | Keys.MButton | Keys.RButton, 						MenuCommands.KeyNudgeWidthIncrease);
			this._keyTable.Add(Keys.Control | Keys.Shift | Keys.Space| Keys.MButton | Keys.LButton, 						MenuCommands.KeyNudgeWidthDecrease);
			
			this._keyTable.Add(Keys.Escape, 					MenuCommands.KeyCancel);
			this._keyTable.Add(Keys.Shift | Keys.LButton | Keys.RButton | Keys.ShiftKey | Keys.Back, 						MenuCommands.KeyReverseCancel);
			this._keyTable.Add(Keys.Return, 					MenuCommands.KeyDefaultAction);
			this._keyTable.Add(Keys.Tab, 						MenuCommands.KeySelectNext);
			this._keyTable.Add(Keys.Shift | Keys.LButton | Keys.Back, 						MenuCommands.KeySelectPrevious);
			
			// Several keys may share one command: Delete and Back both map to Delete, and two
			// combinations map to Cut.
			this._keyTable.Add(Keys.Delete, 					StandardCommands.Delete);
			this._keyTable.Add(Keys.Back, 						StandardCommands.Delete);
			this._keyTable.Add(Keys.Control | Keys.A, 						StandardCommands.SelectAll);
			this._keyTable.Add(Keys.Control | Keys.X, 						StandardCommands.Cut);
			this._keyTable.Add(Keys.Shift | Keys.Space | Keys.RButton | Keys.MButton | Keys.Back, 						StandardCommands.Cut);
		}
		
		
		#region IMessageFilter Members
		/// <summary>
		/// Returning true consumes the message so the focused control never sees it, while false
		/// lets normal dispatch continue. For matched keys, GlobalInvoke's result is passed back as
		/// that decision.
		/// </summary>
		public bool PreFilterMessage(ref Message m){
			if(m.Msg != 0x0100){ //!WM_KEYDOWN
				return false;
			}
			if(this._designerHost.GetView() != null && this._designerHost.GetView().Focused){
				// For example, A pressed with Ctrl held gives Keys.A | Keys.Control, which is the
				// SelectAll entry. A pressed alone gives Keys.A, which is absent from the table,
				// so false is returned.
				Keys key = (Keys) ( (m.WParam.ToInt32()) | (int) Control.ModifierKeys ); //m.WParam.ToInt32() is a keydata(see Keys enum), Control.ModifierKeys is a Keys enum containing state of Ctrl, Alt, Shift  
				// The lookup needs an exact match, so an extra held modifier such as Alt makes an
				// otherwise listed combination miss.
				if (this._keyTable.Contains(key)) {
						return this._designerHost.GlobalInvoke(this._keyTable[key] as CommandID);
					}
				}
			return false;
		}

		#endregion
		
		
		#region Privat Members
		ActionPadPanelDesignerHost	_designerHost;
		Hashtable					_keyTable = new Hashtable();
		#endregion
}
}
