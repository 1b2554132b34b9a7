using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.ConfiguratorServices.TopicService :
	///  Diese Serverklasse analysiert den Aktenzeichenbaum. Sie ihren Datenbestand aber
	///  bezieht sie von verschiedenen weiteren Services.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann
	///  weiterarbeitet.
	///  
	///  Siehe: Dotnet-ClientControl.FoldersTreeControl
	/// </summary>
	public interface ITopicService
	{
    /// <summary>
		/// Get a list of root topics of hierarchical navigation panel
		/// </summary>
		/// <param name="login">LoginView</param>
		///<returns>TopicView[]</returns>
		TopicView[] GetRootTopics(LoginView login);

		/// <summary>
		/// Get a list of sub topics of hierarchical navigation panel
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <param name="topic">TopicView</param>
		///<returns>TopicView[]</returns>
		TopicView[] GetSubTopics(LoginView login, TopicView topic);

		/// <summary>
		/// Get a specific topic 
		/// </summary>
		/// <param name="topicId">string</param>
		///<returns>TopicView</returns>
		TopicView GetTopic(string topicId);

		/// <summary>
		/// Get a specific object pad 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <param name="topic">TopicView</param>
		///<returns>ObjectPadManager</returns>
		ObjectPadManager GetObjectPad(LoginView login, TopicView topic);

		/// <summary>
		/// Get a specific task pad 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <param name="topic">TopicView</param>
		///<returns>TaskPadView</returns>
		TaskPadView GetTaskPad(LoginView login, TopicView topic);

		/// <summary>
		/// Get a specific property sheet 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <param name="topic">TopicView</param>
		///<returns>PropertySheetView</returns>
		PropertySheetView GetPropertySheet(LoginView login, TopicView topic);
  }
}
