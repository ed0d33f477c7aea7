/*
 * Base for the nodes of a tree that browses XenAPI objects. Each node wraps a data object, and the
 * runtime type of that object decides the node's kind, its icon and whether it can expand.
 * Subclasses fill _children in InitChildren, which GetChildren runs again on every read, and can
 * order them with CustomSortChildren. Refresh and CanRefresh do nothing unless a subclass
 * overrides them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

using XenAPI;

namespace Obmeno.Core.Explorer;

public abstract class BaseBinder
{
    protected readonly Session _session = null;
    private readonly string _displayName;
    protected readonly int? _imageIndex;

    protected string _uuid;
    protected List<BaseBinder> _children;
    protected string _value;
    protected string _description;
    protected object _dataObject;
    protected object _sortKey;
    
    protected abstract void InitChildren();
    
    public BaseBinder(Session session, int? imageIndex, string displayName) {
        _session = session;
        _imageIndex = imageIndex;
        _displayName = displayName;
    }
        
    public string DisplayName => _displayName;
    public string Description => _description;
    public virtual string Value => _value;
    public string UUID => _uuid;
    public string DataType => _dataObject?.GetType().Name;
        
    public object SortKey {
        // Without an explicit key, nodes sort by display name and then value, so display name
        // "Size" with value "10" gives "Size|10".
        get => _sortKey ?? $"{_displayName}|{_value}";
        set => _sortKey = value;
    }

    public bool HasChildren
    {
        get
        {
            switch (NodeType)
            {
                case NodeTypeEnum.Error:
                    return false;
                case NodeTypeEnum.List:
                    return true;
                case NodeTypeEnum.Property:
                    return false;
                case NodeTypeEnum.XenModel:
                    return true;
                    default:
                        return false;
            }
        }
    }

    public NodeTypeEnum NodeType
    {
        get
        {
            // Order matters here: a XenAPI object that also implements ICollection counts as
            // XenModel, and null data falls through to Property.
            if (_dataObject is IXenObject)
                return NodeTypeEnum.XenModel;
            if (_dataObject is ICollection)
                return NodeTypeEnum.List;
            if (_dataObject is Exception)
                return NodeTypeEnum.Error;
            return NodeTypeEnum.Property;
        }
    }

    public enum NodeTypeEnum
    {
        XenModel = 0,
        List = 1,
        Property = 2,
        Error = 3
    }
        
    public int ImageIndex
    {
        get
        {
            // An index passed to the constructor wins. Otherwise known XenAPI types get fixed
            // indexes, and anything else uses its NodeType number, so a plain property shows 2.
            if (_imageIndex != null)
                return (int)_imageIndex;
            if (_dataObject is Pool)
                return 4;
            if (_dataObject is Host)
                return 5;
            if (_dataObject is SR)
                return 6;
            if (_dataObject is VDI)
                return 8;
            return (int)NodeType;
        }
    }

    public List<BaseBinder> GetChildren
    {
        get
        {
            // InitChildren runs on every read, so the returned list is whatever the subclass
            // builds at that moment.
            InitChildren();
            return _children;
        }
    }

    protected virtual List<BaseBinder> CustomSortChildren()
    {
        // XenModel nodes come first, then lists, properties and errors, and each group is ordered
        // by SortKey.
        return _children.OrderBy(x=>(int)x.NodeType).ThenBy(x=>x.SortKey).ToList();
    }

    public virtual void Refresh()
    {
            
    }

    public virtual bool CanRefresh()
    {
        return false;
    }
}
