/*
 * Builds the blocking dialog for a data carrier from attribute type descriptions and turns the
 * user's entries back into attribute values. The constructor passes the descriptions to
 * UpdateControls. UpdateControls sets date bounds and defaults and the message field, and hands
 * list-typed message descriptions to UpdateMessage to fill the choice list. The Attributes
 * property then reads the base class's StartDate, EndDate and Message back out under the same
 * three ids. The ids used for reading and for writing must therefore stay in step.
 */
using System;
using System.Collections.Generic;
using TorvoZo.Resources;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;
using Torvozo.Application;
using TorvoZo.Windows.Forms;

using System.Windows.Forms;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources.CashDeskServices;

namespace Torvozo.CashDeskApplication
{
    public class DataCarrierApplicationWindowManager : CashDeskPresentationLayer.DataCarrierApplicationWindowManager
    {
        #region Constants

        /// <summary>
        /// These ids are matched against AttributeTypeView.Id in UpdateControls and written as
        /// AttributeTypeId in Attributes. A description whose id matches none of them is ignored.
        /// </summary>
        private const string _cBlockingStartDateId = "BlockingStartDate";
        private const string _cBlockingEndDateId = "BlockingEndDate";
        private const string _cBlockingMessageId = "BlockingMessage";

        #endregion

        #region Attributes

        /// <summary>
        /// Holds the pairs built from the last list-typed message description. UpdateMessage clears
        /// and refills it on each call and publishes an array copy through Messages.
        /// </summary>
        private List<OneToOneRelationStruct> _messages = new List<OneToOneRelationStruct>();

        #endregion

        #region Constructor

        public DataCarrierApplicationWindowManager(AttributeTypeView[] attributeTypes)
            : base()
        {
            // The touch-screen extension is turned off only when the service returns a validation
            // whose Value is false. A null result leaves it on.
            ValidationView useTouchScreenOK = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            this.UseTouchScreenExtension = ((useTouchScreenOK == null) || (useTouchScreenOK.Value));

            // A null or empty array leaves the base class's default bounds and values untouched.
            if (attributeTypes != null)
                if (attributeTypes.Length > 0)
                    UpdateControls(attributeTypes);

            //patch: the dialogresult should be in Cancel mode for security
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }
        #endregion

        #region Properties

        public AttributeView[] Attributes
        {
            get
            {
                // Each read builds a fresh array of three values. Dates are cut to midnight by
                // .Date, so a start chosen as 14:30 on a day is sent as 00:00 of that day. Message
                // is passed through as it is, even when empty.
                List<AttributeView> list = new List<AttributeView>();
                AttributeView attributeView;


                attributeView = new AttributeView();
                attributeView.AttributeTypeId = _cBlockingStartDateId;
                attributeView.Value = StartDate.Date;
                list.Add(attributeView);

                attributeView = new AttributeView();
                attributeView.AttributeTypeId = _cBlockingEndDateId;
                attributeView.Value = EndDate.Date;
                list.Add(attributeView);

                attributeView = new AttributeView();
                attributeView.AttributeTypeId = _cBlockingMessageId;
                attributeView.Value = Message;
                list.Add(attributeView);
                if (list.Count > 0)
                {
                    return list.ToArray();
                }
                else
                {
                    return null;
                }
            }
        }

        #endregion

        #region Methods

        private void UpdateControls(AttributeTypeView[] array)
        {
            if (array != null)
                foreach (AttributeTypeView attributeType in array)
                {
                    // Start and end dates have separate checks keyed on the id, so each
                    // description updates at most one of them. A description with a matching id
                    // but a non-date type is skipped.
                    if (attributeType is DateAttributeTypeView)
                        if (attributeType.Id == _cBlockingStartDateId)
                        {
                            DateAttributeTypeView dateAttributeType = (DateAttributeTypeView)attributeType;

                            // Min and max are copied straight from the description and are not
                            // compared with the default set below.
                            this.MinStartDate = dateAttributeType.MinValue;
                            this.MaxStartDate = dateAttributeType.MaxValue;
                            // A default that is not a DateTime, null included, falls back to
                            // today's date at midnight.
                            if (dateAttributeType.DefaultValue is DateTime)
                            {
                                this.StartDate = (DateTime)dateAttributeType.DefaultValue;
                            }
                            else
                            {
                                this.StartDate = DateTime.Today;
                            }
                        }

                    if (attributeType is DateAttributeTypeView)
                        if (attributeType.Id == _cBlockingEndDateId)
                        {
                            DateAttributeTypeView dateAttributeType = (DateAttributeTypeView)attributeType;

                            this.MinEndDate = dateAttributeType.MinValue;
                            this.MaxEndDate = dateAttributeType.MaxValue;
                            if (dateAttributeType.DefaultValue is DateTime)
                            {
                                this.EndDate = (DateTime)dateAttributeType.DefaultValue;
                            }
                            else
                            {
                                this.EndDate = DateTime.Today;
                            }
                        }

                    // A string description fills the free-text message with its default (empty
                    // when the default is null) and its length limits. A list description with the
                    // same id goes to UpdateMessage instead.
                    if (attributeType is StringAttributeTypeView && attributeType.Id == _cBlockingMessageId)
                    {
                        StringAttributeTypeView stringAttributeType = (StringAttributeTypeView)attributeType;

                        this.Message = ((stringAttributeType.DefaultValue != null) ? stringAttributeType.DefaultValue.ToString() : string.Empty);
                        this.MaxLength = stringAttributeType.MaxLength;
                        this.MinLength = stringAttributeType.MinLength;
                    }
                    else if (attributeType is ListAttributeTypeView &&
                        attributeType.Id == _cBlockingMessageId)
                    {
                        UpdateMessage(attributeType);
                    }
                }
        }

        private void UpdateMessage(AttributeTypeView attributeType)
        {
            // Messages is set to null before being rebuilt, so the previous choices are dropped
            // even if the new list turns out empty.
            _messages.Clear();
            // A default struct serves as the not-found marker; its RelatedObject stays null until
            // a match is stored.
            OneToOneRelationStruct foundMessage = new OneToOneRelationStruct();
            this.Messages = null;

            ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
            if (listAttributeType.List != null)
            {
                foreach (ListItemView item in listAttributeType.List)
                {
                    OneToOneRelationStruct message = new OneToOneRelationStruct(item, item.StringRepresentation);
                    _messages.Add(message);

                    // Only the first item whose RelatedObject equals the description's default
                    // under == is kept. Later equal items do not replace it, and a null default
                    // never matches.
                    if ((foundMessage.RelatedObject == null) && (attributeType.DefaultValue != null)
                        && (message.RelatedObject == attributeType.DefaultValue))
                    {
                        foundMessage = message;
                    }
                }
            }

            // When free text is allowed beside the list, the length limits come from
            // ValueOutsideList rather than from the list description itself.
            if (listAttributeType.ValueOutsideListAuthorized)
            {
                this.ValueOutSideListAllowed = true;
                this.MaxLength = listAttributeType.ValueOutsideList.MaxLength;
                this.MinLength = listAttributeType.ValueOutsideList.MinLength;
            }

            // Messages receives a new array, so clearing _messages on a later call does not change
            // what was published.
            this.Messages = _messages.ToArray();

            // With no match, SelectedMessage keeps whatever value it already had.
            if (foundMessage.RelatedObject != null)
            {
                this.SelectedMessage = foundMessage;
            }
        }

        #endregion
    }
}
