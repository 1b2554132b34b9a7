/*
 * Serves as the common object pad for orders and order payments, with loading, creating and
 * lookups going through OrderServiceManager. GetObject and AddNewObject wrap a view in Order or
 * OrderPayment and remember its short view and type. GetPropertySheetControl reuses that
 * remembered pair when the requested id matches, and otherwise fetches the views again. Property
 * sheets and child object pad managers created here are kept in lists and disposed together in
 * Dispose.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Helpers.Collections;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;
using PropertySheetControl = TorvoZo.Windows.Forms.PropertySheetControl;


namespace Torvozo.CRMApplication
{
	public abstract class BasicOrderObjectPadWindowManager : ObjectPadWindowManager
	{
		#region const, enum

		/// <summary>
		/// Localization domain used with LocalizationEnum values in FindMessage.
		/// </summary>
		private const Int32 _cLocalizationDomain = 17;

		private enum LocalizationEnum
		{
			WaitingMessage
		}

		private static String FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
		}

		#endregion

		#region attributes

		private readonly LoginView _login;

		/// <summary>
		/// Child managers created through GetObjectPadWindowManagerFromAttribute, kept only so
		/// Dispose can release them.
		/// </summary>
		private List<ObjectPadWindowManager> _createdObjectPadWM;
		private List<TorvoZo.Windows.Forms.PropertySheetControl> _createdPropertySheets;

		/// <summary>
		/// Short view and wrapper type of the last object loaded or created; cleared at the start
		/// of each GetObject and AddNewObject call.
		/// </summary>
		private ShortView _lastLoadedShortView = null;
		private Type _lastLoadedShortViewType = null;

		#endregion

		#region constructor

		protected internal BasicOrderObjectPadWindowManager(LoginView login, OrderLimitationView limitation)
			: base(login, OrderServiceManager.MyInstance, limitation)
		{
			_login = login;
			this.WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
		}

		#endregion

		/// <summary>
		/// The Order value takes precedence, and the OrderPayment value is used only when the Order
		/// one is empty. Setting the property writes the same id to both.
		/// </summary>
		public override String LastUpdatedObjectId
		{
			get
			{
				if (!String.IsNullOrEmpty(Order.LastSavedObjectIdToSelect))
				{
					return Order.LastSavedObjectIdToSelect;
				}
				else if (!String.IsNullOrEmpty(OrderPayment.LastSavedObjectIdToSelect))
				{
					return OrderPayment.LastSavedObjectIdToSelect;
				}
				return null;
			}
			set
			{
				Order.LastSavedObjectIdToSelect = value;
				OrderPayment.LastSavedObjectIdToSelect = value;
			}
		}

		#region main method overrides
		#region object pad request attributes

		/// <summary>
		/// The kind of full view decides the wrapper: an OrderView gives an Order and an
		/// OrderPaymentView gives an OrderPayment. Any other result, or an empty id, returns null
		/// and leaves the cache empty.
		/// </summary>
		public override IStorableObject GetObject(Object id)
		{
			_lastLoadedShortView = null;
			_lastLoadedShortViewType = null;
			if (id == null || String.IsNullOrEmpty(id.ToString()))
			{
				return null;
			}
			BaseView fullView = OrderServiceManager.MyInstance.GetFullView(_login, id.ToString());
			if (fullView != null && fullView is OrderView)
			{
				Order o = new Order(this, _login, (OrderView)fullView);
				_lastLoadedShortView = Order.OrderToShortView(o);
				_lastLoadedShortViewType = typeof(Order);
				return o;
			}
			else if (fullView != null && fullView is OrderPaymentView)
			{
				OrderPayment p = new OrderPayment(this, _login, (OrderPaymentView)fullView);
				_lastLoadedShortView = OrderPayment.OrderPaymentToShortView(p);
				_lastLoadedShortViewType = typeof(OrderPayment);
				return p;
			}
			return null;
		}

		/// <summary>
		/// A Create right check that returns a non-null view with a false Value shows its message
		/// and returns null. A null check result counts as allowed. A type other than Order or
		/// OrderPayment returns null.
		/// </summary>
		public override IStorableObject AddNewObject(Type objectType)
		{
			_lastLoadedShortView = null;
			_lastLoadedShortViewType = null;
			if (objectType == typeof(Order))
			{
				ValidationView validationView = OrderServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
				if (validationView != null && !validationView.Value)
				{
					Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
				}
				else
				{
					OrderView view = OrderServiceManager.MyInstance.CreateNewOrder(_login);
					Order o = new Order(this, _login, view);
					_lastLoadedShortView = Order.OrderToShortView(o);
					_lastLoadedShortViewType = typeof(Order);
					return o;
				}
			}
			else if (objectType == typeof(OrderPayment))
			{
				ValidationView validationView = OrderServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);
				if (validationView != null && !validationView.Value)
				{
					Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
				}
				else
				{
					OrderPaymentView view = OrderServiceManager.MyInstance.CreateNewOrderPayment(_login);
					OrderPayment o = new OrderPayment(this, _login, view);
					_lastLoadedShortView = OrderPayment.OrderPaymentToShortView(o);
					_lastLoadedShortViewType = typeof(OrderPayment);
					return o;
				}
			}
			return null;
		}

		/// <summary>
		/// propertySheetSize is set to the standard window size before any early return. A cache
		/// hit avoids two service calls. Otherwise the full view is fetched only to learn which
		/// wrapper type to use.
		/// </summary>
		public override TorvoZo.Windows.Forms.PropertySheetControl GetPropertySheetControl(Object id, out Size propertySheetSize)
		{
			propertySheetSize = PresentationLayerHelper.cStandardWindowSize;
			if (id == null || String.IsNullOrEmpty(id.ToString()))
			{
				return null;
			}
			ShortView shortView = null;
			Type objectType = null;
			if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
			{
				shortView = _lastLoadedShortView;
				objectType = _lastLoadedShortViewType;
			}
			else
			{
				shortView = OrderServiceManager.MyInstance.GetShortView(_login, id.ToString());
				BaseView fullView = OrderServiceManager.MyInstance.GetFullView(_login, id.ToString());
				if (fullView != null)
				{
					if (fullView is OrderView)
					{
						objectType = typeof(Order);
					}
					else if (fullView is OrderPaymentView)
					{
						objectType = typeof(OrderPayment);
					}
				}
			}
			if (shortView != null && objectType != null)
			{
				// Browsing stays enabled in the sheet only when more than one object is in the
				// filtered list.
				bool keepBrowsingStatus = FilteredObjectsNumber > 1;
				PropertySheetControl result = null;
				if (objectType == typeof(Order))
				{
					result = HelperClass.CreatePropertySheetOrder(this, _login, shortView, false, keepBrowsingStatus);
				}
				else if (objectType == typeof(OrderPayment))
				{
					result = HelperClass.CreatePropertySheetOrderPayment(this, _login, shortView, false, keepBrowsingStatus);
				}
				// Sheets are remembered so Dispose can release them with this manager.
				if (result != null)
				{
					if (_createdPropertySheets == null)
					{
						_createdPropertySheets = new List<PropertySheetControl>();
					}
					_createdPropertySheets.Add(result);
				}
				return result;
			}
			return null;
		}

		public override ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
		{
			if (objectPadAttribute != null)
			{
				ObjectPadWindowManager res = HelperClass.CreateObjectPadWindowManagerFromAttribute(_login, objectPadAttribute);
				if (res != null)
				{
					if (_createdObjectPadWM == null)
					{
						_createdObjectPadWM = new List<ObjectPadWindowManager>();
					}
					_createdObjectPadWM.Add(res);
				}
				return res;
			}
			return null;
		}

		/// <summary>
		/// Tracked children are disposed only on an explicit dispose and only once. The base
		/// Dispose runs in every case.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (!Disposed)
			{
				if (disposing)
				{
					if (_createdObjectPadWM != null && _createdObjectPadWM.Count > 0)
					{
						foreach (ObjectPadWindowManager objectPad in _createdObjectPadWM)
						{
							objectPad.Dispose();
						}
					}
					if (_createdPropertySheets != null && _createdPropertySheets.Count > 0)
					{
						foreach (PropertySheetControl sheet in _createdPropertySheets)
						{
							sheet.Dispose();
						}
					}
				}
			}
			base.Dispose(disposing);
		}

		public override Boolean FinishProcess()
		{
			return base.FinishProcess();
		}

		#endregion
		#endregion
	}
}
