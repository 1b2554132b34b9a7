/*
 * Builds the configurator's navigation tree from the topic service and loads the matching content
 * panel when a node is selected. The constructor walks the whole topic hierarchy recursively,
 * keying each topic's picture in a shared ImageList by the topic Id. Setting SelectedNode reads
 * the node's TopicView and handles it by type. A task pad replaces TaskPad, and an object pad
 * disposes the previous ObjectPad and builds a new one. A property sheet is raised as an event.
 * TaskPad, ObjectPad and SelectedNode announce changes through OnPropertyChanged.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;

using TorvoZo.Windows.Forms;

using Torvozo.Services;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.PresentationLayer;


namespace Torvozo.ConfiguratorApplication
{
    class ConfiguratorWindowManager : Torvozo.ConfiguratorPresentationLayer.ConfiguratorWindowManager
    {
        public ConfiguratorWindowManager(LoginView login)
        {
            _login = login;
            _rootNodes = new BindingList<TreeNode>();
            _images = new ImageList();
            // Every topic picture is stored as a 32-bit, 16×16 image.
            _images.ColorDepth = ColorDepth.Depth32Bit;
            _images.ImageSize = new Size(16, 16);
            _images.TransparentColor = Color.Transparent;

            // Create root nodes
            ICollection rootTopics = TopicServiceManager.MyInstance.GetRootTopics(_login);
            // With no root topics, RootNodes stays empty and _selectedNode stays null.
            if (rootTopics != null && rootTopics.Count > 0)
            {
                foreach (TopicView topic in rootTopics)
                {
                    // BuildTree loads the whole subtree now, with one GetSubTopics call per topic.
                    TreeNode node = new TreeNode(topic.StringRepresentation, BuildTree(topic));
                    node.Tag = topic;
                    // The image is stored under the topic Id, and both image keys use that same
                    // Id, so a node finds its picture by Id.
                    _images.Images.Add(topic.Id, topic.Picture);
                    node.SelectedImageKey = topic.Id;
                    node.ImageKey = topic.Id;

                    _rootNodes.Add(node);
                }

                // The first root is set on the field rather than through SelectedNode, so no
                // notification is raised and no content is loaded at startup.
                _selectedNode = _rootNodes[0];
            }
        }


        #region IConfiguratorWindowManager Members

        /// <summary>
        /// These three values are fetched from the application service on every read, not cached.
        /// </summary>
        public override String ApplicationTitle
        {
            get { return ApplicationServiceManager.MyInstance.GetApplicationTitle(); }
        }

        public override Image ApplicationLogo
        {
            get { return ApplicationServiceManager.MyInstance.GetApplicationLogoSmall(); }
        }

        public override Icon ApplicationIcon
        {
            get { return ApplicationServiceManager.MyInstance.GetApplicationIcon(); }
        }

        public override BindingList<TreeNode> RootNodes
        {
            get { return _rootNodes; }
        }

        public override TreeNode SelectedNode
        {
            get { return _selectedNode; }
            // The new node must be non-null and carry a TopicView in its Tag, as nodes built by
            // this class do. The cast and dereference below rely on it.
            set
            {
                _selectedNode = value;
                // The selection change is announced before the content is loaded, so listeners see
                // the new node before TaskPad or ObjectPad changes.
                this.OnPropertyChanged(new PropertyChangedEventArgs("SelectedNode"));

                TopicView topicView = (TopicView)_selectedNode.Tag;
                switch (topicView.Type)
                {
                    case TopicTypeEnum.TaskPad:
                        TaskPadView taskPadView = TopicServiceManager.MyInstance.GetTaskPad(_login, topicView);
                        // When the service returns no view or an empty task pad, TaskPad is
                        // cleared.
                        if (taskPadView != null && taskPadView.TaskPad != null)
                        {
                            this.TaskPad = taskPadView.TaskPad;
                        }
                        else
                        {
                            this.TaskPad = null;
                        }
                        break;

                    case TopicTypeEnum.ObjectPad:
                        // A topic of type ObjectPad is cast to ObjectPadTopicView to read which
                        // kind of object pad it describes.
                        ObjectPadTopicView objectPadTopicView = (ObjectPadTopicView)topicView;
                        if (objectPadTopicView != null)
                        {
                            // The old control is torn down first. If its manager is an
                            // ObjectPadWindowManager, that manager is disposed and detached, and
                            // then the control itself is disposed.
                            if (this.ObjectPad != null)
                            {
                                if (this.ObjectPad.ObjectPadManager != null &&
                                    this.ObjectPad.ObjectPadManager is Torvozo.Application.ObjectPadWindowManager)
                                {
                                    ((Torvozo.Application.ObjectPadWindowManager)this.ObjectPad.ObjectPadManager).Dispose();
                                    this.ObjectPad.ObjectPadManager = null;
                                }
                                this.ObjectPad.Dispose();
                                this.ObjectPad = null;
                            }

                            IObjectPadManager objectPadManager = null;

                            // Undefined, ActionPad, DataPresentation and Catalog pads come from
                            // the topic service. The other listed types build a local manager with
                            // the login. Any unlisted type leaves the manager null, which clears
                            // ObjectPad.
                            switch (objectPadTopicView.ObjectPadType)
                            {
                                case ObjectPadTypeEnum.Undefined:
                                case ObjectPadTypeEnum.ActionPad:
                                case ObjectPadTypeEnum.DataPresentation:
                                    objectPadManager = TopicServiceManager.MyInstance.GetObjectPad(_login, topicView);
                                    break;

                                case ObjectPadTypeEnum.B2BCustomer:
                                    objectPadManager = new B2BCustomerObjectPadWindowManager(_login);
                                    break;

                                case ObjectPadTypeEnum.Catalog:
                                    objectPadManager = TopicServiceManager.MyInstance.GetObjectPad(_login, topicView);
                                    break;

                                case ObjectPadTypeEnum.PaymentType:
                                    objectPadManager = new PaymentTypeObjectPadWindowManager(_login);
                                    break;

                                case ObjectPadTypeEnum.Preference:
                                    objectPadManager = new PreferenceObjectPadWindowManager(_login);
                                    break;

                                case ObjectPadTypeEnum.PriceCategory:
                                    objectPadManager = new PriceCategoryObjectPadWindowManager(_login);
                                    break;

                                case ObjectPadTypeEnum.Product:
                                    objectPadManager = new ProductObjectPadWindowManager(_login);
                                    break;
                            }

                            if (objectPadManager != null)
                            {
                                this.ObjectPad = new ObjectPadControl(objectPadManager, false);
                            }
                            else
                            {
                                this.ObjectPad = null;
                            }
                        }
                        break;

                    case TopicTypeEnum.PropertySheet:
                        // A property sheet is only raised as an event when the view, its control
                        // and its storable objects are all present. TaskPad and ObjectPad are left
                        // unchanged either way.
                        PropertySheetView propertySheetView = TopicServiceManager.MyInstance.GetPropertySheet(_login, topicView);
                        if (propertySheetView != null && propertySheetView.Control != null && propertySheetView.StorableObjects != null)
                        {
                            this.OnPropertySheetRequired(new PropertySheetEventArgs(this, propertySheetView.Control, propertySheetView.StorableObjects));
                        }
                        break;
                }
            }
        }

        public override ImageList Images
        {
            get { return _images; }
        }

        public override TaskPadControl TaskPad
        {
            get { return _taskPad; }
            set
            {
                // Only a null-to-null assignment is skipped. Any other assignment raises TaskPad,
                // even when it is the same instance.
                if (value != null || _taskPad != null)
                {
                    _taskPad = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("TaskPad"));
                }
            }
        }

        public override ObjectPadControl ObjectPad
        {
            get { return _objectPad; }
            set
            {
                // As with TaskPad, only null replacing null is silent. The ObjectPad branch above
                // relies on this to announce clearing the pad.
                if (value != null || _objectPad != null)
                {
                    _objectPad = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("ObjectPad"));
                }
            }
        }

        #endregion

        /// <summary>
        /// Returns child nodes for a topic by recursing into each subtopic. A leaf gets an empty
        /// array rather than null, so the TreeNode constructor always receives a child array.
        /// </summary>
        TreeNode[] BuildTree(TopicView topic)
        {
            ICollection topics = TopicServiceManager.MyInstance.GetSubTopics(_login, topic);
            if (topics != null && topics.Count != 0)
            {
                List<TreeNode> branches = new List<TreeNode>();
                foreach (TopicView item in topics)
                {
                    TreeNode node = new TreeNode(item.StringRepresentation, BuildTree(item));
                    node.Tag = item;
                    _images.Images.Add(item.Id, item.Picture);
                    node.SelectedImageKey = item.Id;
                    node.ImageKey = item.Id;
                    branches.Add(node);
                }

                return branches.ToArray();
            }
            else
            {
                return new TreeNode[0];
            }
        }


        /// <summary>
        /// This login is used for every topic service call and passed to the locally built object
        /// pad managers.
        /// </summary>
        LoginView _login;

        BindingList<TreeNode> _rootNodes;
        TreeNode _selectedNode;
        ImageList _images;
        TaskPadControl _taskPad;
        ObjectPadControl _objectPad;
    }
}
