/*
 * Builds a lazily expanded tree of XenAPI data, where each node shows a name, a value string and a
 * description and keeps the object it was made from. When a node's children are requested,
 * InitChildren branches on that object: API records are walked property by property through
 * reflection, dictionaries and lists entry by entry, and anything else becomes one leaf. A
 * reference of type XenRef<T> is passed as dynamic to the matching AddXenRef overload, which
 * fetches the record over the node's session and adds it as a child. VM records go through
 * AddXenRecord to get a power-state image index. Reference lists and dictionaries first appear as
 * count summaries, so their records are fetched only when that summary node is expanded, and
 * failures while resolving become child nodes showing the exception message.
 */
namespace Obmeno.Core.Explorer
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using Melvevan.Libraries.VelviTia.Extensions;
    using XenAPI;

    public class GenericPropertyItem : BaseBinder
    {
        /// <summary>
        /// The string form of a reference that points to nothing. Every AddXenRef overload compares
        /// against it first and adds no child for it, so unset links never cause a record fetch.
        /// </summary>
        private const string NULLRef = "OpaqueRef:NULL";
        
        /// <summary>
        /// Builds a node with no image index. The dataObject decides, through InitChildren, which
        /// children this node gets when it is expanded.
        /// </summary>
        public GenericPropertyItem(Session session, string displayName, string value, string description, object dataObject) :
            base (session, null, displayName)
        {
            Init(value, description, dataObject);
        }

        /// <summary>
        /// Variant with an image index, used by AddXenRecord so VM nodes carry a power-state image.
        /// </summary>
        public GenericPropertyItem(Session session, int? imageIndex, string displayName, string value, string description,
            object dataObject) : base(session, imageIndex, displayName)
        {
            Init(value, description, dataObject);
        }

        /// <summary>
        /// Shared by both constructors. For API records the uuid is read by property name through
        /// the GetProperty extension, so every IXenObject type is handled by the same line without
        /// a per-type cast.
        /// </summary>
        private void Init(string value, string description, object dataObject)
        {
            _value = value;
            _description = description;
            _dataObject = dataObject;
            if (_dataObject is IXenObject)
                _uuid = ((IXenObject) _dataObject).GetProperty<string>("uuid", true);
        }

        /// <summary>
        /// Fills _children when the base class asks for them. API records are tested before
        /// IDictionary and IList, so a record is walked by its properties rather than treated as a
        /// collection. _dataObject must be non-null here, since GetType is called before any test.
        /// </summary>
        protected override void InitChildren()
        {
            _children = new List<BaseBinder>();

            Type type = _dataObject.GetType();

            if (_dataObject is IXenObject)
            {
                ExpandDataObject();
            }
            else
            {
                if (_dataObject is IDictionary)
                {
                    ExpandDictionary((IDictionary)_dataObject);
                }
                else {if (_dataObject is IList)
                {
                    ExpandList((IList)_dataObject);
                }
                else
                {
                    // A scalar leaf: value from ToString, description from the runtime type name,
                    // so an int gives Int32.
                    _children.Add(new GenericPropertyItem(_session, "", _dataObject.ToString(), type.Name, _dataObject));
                }}
            }
            // Sorting runs once after whichever branch ran, so every kind of child goes through
            // the same ordering.
            _children = CustomSortChildren();
        }

        /// <summary>
        /// Labels each element by its 1-based position padded to three digits: the first is 001,
        /// the twelfth 012, and the thousandth grows to 1000. Labels compared as text therefore
        /// stay in position order only up to 999 items.
        /// </summary>
        private void ExpandList(IList items)
        {
            int item = 1;
            foreach (object o in items)
            {
                // XenRef<T> is recognized by its generic type name, which is the same for every T.
                // The cast to dynamic lets the runtime pick the AddXenRef overload for that T; if
                // none exists, the binder throws and the catch below turns that into an error
                // node, just as it does for a failed record fetch.
                if (o.GetType().Name == "XenRef`1")
                {
                    try
                    {
                        AddXenRef($"{item:000}", (dynamic) o);
                    }
                    catch (Exception ex)
                    {
                        _children.Add(new GenericPropertyItem(_session, $"{item:000}", ex.Message, "", ex));
                    }
                    
                }
                else
                {
                    // AddXenRecord has only a VM overload, so other record types end in the catch
                    // and appear as an error node carrying the binder's message.
                    if (o is IXenObject)
                    {
                        try
                        {
                            AddXenRecord($"{item:000}", (dynamic)o);
                        }
                        catch (Exception ex)
                        {
                            _children.Add(new GenericPropertyItem(_session, $"{item:000}", ex.Message, "", ex));
                        }           
                    }
                    else
                    {
                        _children.Add(new GenericPropertyItem(_session, $"{item:000}", o.ToString(), "", o));  
                    }
                }
                // The counter advances for every element, including NULL references that add no
                // child, so labels keep their list positions and may have gaps.
                item ++;
            }
        }

        /// <summary>
        /// Entries follow the same three cases as lists. References and records are labeled with
        /// the running counter, while plain values and error nodes are labeled with the entry's
        /// key, so a string map shows its keys as names.
        /// </summary>
        private void ExpandDictionary(IDictionary dic)
        {
            int item = 1;
            foreach (DictionaryEntry kvp in dic)
            {
                if (kvp.Value.GetType().Name == "XenRef`1")
                {
                    try
                    {
                        AddXenRef($"{item:000}", (dynamic)kvp.Value);
                    }
                    catch (Exception ex)
                    {
                        _children.Add(new GenericPropertyItem(_session, kvp.Key.ToString(), ex.Message, "", ex));
                    }
                }
                else
                {
                    if (kvp.Value is IXenObject)
                    {
                        try
                        {
                            AddXenRecord($"{item:000}", (dynamic)kvp.Value);
                        }
                        catch (Exception ex)
                        {
                            _children.Add(new GenericPropertyItem(_session, kvp.Key.ToString(), ex.Message, "", ex));
                        }           
                    }
                    else
                    {
                        _children.Add(new GenericPropertyItem(_session, kvp.Key.ToString(), kvp.Value.ToString(), "", kvp.Value));
                    }
                }
                // Advances for every entry so counter labels match entry positions.
                item++;
            }
        }

        /// <summary>
        /// Walks the public properties of the record through reflection. XenRef is detected here
        /// from the declared property type, not the runtime value. Lists and dictionaries become
        /// summary nodes instead of being expanded in place, so one expansion adds only one level
        /// to the tree.
        /// </summary>
        private void ExpandDataObject()
        {
            var properties = _dataObject.GetType().GetProperties();
            foreach (var property in properties)
            {
                object o = property.GetValue(_dataObject, null);
                if (property.PropertyType.Name == "XenRef`1")
                {
                    try
                    {
                        AddXenRef(property.Name, (dynamic)o);
                    }
                    catch (Exception ex)
                    {
                        // The error node keeps the exception as its data object; expanding it
                        // yields one leaf with the exception text and its type name as
                        // description.
                        _children.Add(new GenericPropertyItem(_session, property.Name, ex.Message, "", ex));
                    }
                }
                else
                {
                    if (o is IList)
                    {
                        AddList(property.Name, (IList)o);    
                    }
                    else {if (o is IDictionary)
                    {
                        AddDictionary(property.Name, (IDictionary)o);
                    }
                    else
                    {
                        // The record's opaque_ref property is not shown as a row; every other
                        // scalar property becomes a leaf named after the property.
                        if (property.Name != "opaque_ref")   
                            _children.Add(new GenericPropertyItem(_session, property.Name, o.ToString(), "", o));
                    }}
                    
                }
            }
        }

        /// <summary>
        /// Shows only the entry count, for example 3 Items. The dictionary stays as data object, so
        /// ExpandDictionary runs when this node is expanded.
        /// </summary>
        private void AddDictionary(string name, IDictionary items)
        {
            _children.Add(new GenericPropertyItem(_session, name, $"{items.Count} Items", "", items));            
        }

        /// <summary>
        /// Chooses between a lazy summary and an inline value by the list's generic type argument.
        /// Single throws if the type has more than one type argument; non-generic lists such as
        /// ArrayList have none and take the inline path.
        /// </summary>
        private void AddList(string name, IList items)
        {
            Type type = items.GetType();
            if (type.GenericTypeArguments.Count() > 0 && type.GenericTypeArguments.Single().Name == "XenRef`1")
            {
                // Reference lists are not resolved here: the list is kept so ExpandList fetches
                // each record only when this summary node is opened.
                _children.Add(new GenericPropertyItem(_session, name, $"{items.Count} Items", "", (IList)items));
            }
            else
            {
                // Other lists are flattened into one value joined with " , ", so three strings a,
                // b and c give a , b , c, and an empty list gives an empty value.
                string values = "";
                foreach (object o in items)
                {
                    if (!String.IsNullOrEmpty(values))
                        values += " , ";
                    values += o.ToString();
                }
                _children.Add(new GenericPropertyItem(_session, name, values, "", null));
            }
        }
        
        
        /// <summary>
        /// Picks an image index from the VM record. Power state is tested before is_a_template, so
        /// a halted template gets 10, not 7; only a template in none of the three listed states
        /// gets 7, and a non-template in any other state keeps 0.
        /// </summary>
        private void AddXenRecord(string propName, VM record)
        {
            int imageIndex = 0;

            if (record.power_state == vm_power_state.Running)
            {
                imageIndex = 9;
            } 
            else if (record.power_state == vm_power_state.Halted)
            {
                imageIndex = 10;
            }
            else if (record.power_state == vm_power_state.Suspended)
            {
                imageIndex = 11;
            } 
            else if (record.is_a_template)
            {
                imageIndex = 7;
            }

            var exp = new GenericPropertyItem(_session, imageIndex, propName, record.name_label, record.name_description,
                record);
            exp.SortKey = record.name_label;
            _children.Add(exp);
        }

        /// <summary>
        /// Each AddXenRef overload follows one pattern: skip the NULL reference, fetch the record
        /// over the session, copy the reference onto the record, then add a node with a
        /// type-specific value and description. Host nodes use name label and name description.
        /// </summary>
        private void AddXenRef(string propName, XenRef<Host> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            Host item = Host.get_record(_session, opaque_ref);
            // Writing the reference onto the fetched record lets the child's data object carry the
            // reference it was fetched by; ExpandDataObject then leaves that property out of the
            // rows.
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }

        private void AddXenRef(string propName, XenRef<SR> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            SR item = SR.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }
        
        /// <summary>
        /// Tasks get a TaskItem node instead of a GenericPropertyItem, and propName is not passed
        /// on to it.
        /// </summary>
        private void AddXenRef(string propName, XenRef<Task> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            Task item = Task.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new TaskItem<Task>(_session, item));
        }

        /// <summary>
        /// VM references go through AddXenRecord, so a referenced VM gets the same image index and
        /// SortKey as a VM record found directly in a list.
        /// </summary>
        private void AddXenRef(string propName, XenRef<VM> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VM item = VM.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            AddXenRecord(propName, item);
        }

        private void AddXenRef(string propName, XenRef<VDI> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VDI item = VDI.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }

        /// <summary>
        /// VBD nodes, like VIF and PIF nodes, show the device name as value and no description.
        /// </summary>
        private void AddXenRef(string propName, XenRef<VBD> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VBD item = VBD.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.device, "", item));
        }
        /// <summary>
        /// Metrics nodes, here and for host, VM and guest metrics, show a fixed Metrics value and
        /// differ only by the property name used as label.
        /// </summary>
        private void AddXenRef(string propName, XenRef<VBD_metrics> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VBD_metrics item = VBD_metrics.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, "Metrics", "", item));
        }
        private void AddXenRef(string propName, XenRef<VIF> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VIF item = VIF.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.device, "", item));
        }
        private void AddXenRef(string propName, XenRef<PIF> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            PIF item = PIF.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.device, "", item));
        }
        /// <summary>
        /// For networks the name label fills both value and description.
        /// </summary>
        private void AddXenRef(string propName, XenRef<Network> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            Network item = Network.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_label, item));
        }
        
        private void AddXenRef(string propName, XenRef<Host_metrics> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            Host_metrics item = Host_metrics.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, "Metrics", "", item));
        }

        private void AddXenRef(string propName, XenRef<VM_metrics> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VM_metrics item = VM_metrics.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, "Metrics", "", item));
        }
        
        private void AddXenRef(string propName, XenRef<VM_guest_metrics> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VM_guest_metrics item = VM_guest_metrics.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, "Metrics", "", item));
        }
        
        /// <summary>
        /// PBD nodes use the uuid as value.
        /// </summary>
        private void AddXenRef(string propName, XenRef<PBD> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            PBD item = PBD.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.uuid, "", item));
        }
        
        /// <summary>
        /// The value joins model name and CPU number, so a model name M with number 2 gives M [2].
        /// </summary>
        private void AddXenRef(string propName, XenRef<Host_cpu> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            Host_cpu item = Host_cpu.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, $"{item.modelname} [{item.number}]", "", item));
        }
        
        /// <summary>
        /// PCI nodes show class name as value and vendor name as description.
        /// </summary>
        private void AddXenRef(string propName, XenRef<PCI> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            PCI item = PCI.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.class_name, item.vendor_name, item));
        }
        
        private void AddXenRef(string propName, XenRef<PGPU> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            PGPU item = PGPU.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, "GPU", "", item));
        }
        
        private void AddXenRef(string propName, XenRef<GPU_group> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            GPU_group item = GPU_group.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }
        
        /// <summary>
        /// USB nodes show the product description as value and the description field as
        /// description.
        /// </summary>
        private void AddXenRef(string propName, XenRef<PUSB> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            PUSB item = PUSB.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.product_desc, item.description, item));
        }
        
        private void AddXenRef(string propName, XenRef<VMPP> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VMPP item = VMPP.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }
        
        private void AddXenRef(string propName, XenRef<VMSS> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VMSS item = VMSS.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }
        
        private void AddXenRef(string propName, XenRef<VM_appliance> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            VM_appliance item = VM_appliance.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }
        
        /// <summary>
        /// DR task nodes show a fixed DR Task value.
        /// </summary>
        private void AddXenRef(string propName, XenRef<DR_task> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            DR_task item = DR_task.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, "DR Task", "", item));
        }
        
        /// <summary>
        /// Console nodes show their location as value.
        /// </summary>
        private void AddXenRef(string propName, XenRef<XenAPI.Console> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            XenAPI.Console item = XenAPI.Console.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.location, "", item));
        }
        
        private void AddXenRef(string propName, XenRef<Pool_update> opaque_ref)
        {
            if ((string) opaque_ref == NULLRef) return;
            
            Pool_update item = Pool_update.get_record(_session, opaque_ref);
            item.opaque_ref = opaque_ref;
            _children.Add(new GenericPropertyItem(_session, propName, item.name_label, item.name_description, item));
        }
    }
}
