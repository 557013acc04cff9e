/*
 * Carries the settings of one workflow as a plain mutable object: its names and description, its
 * XAML text, and the ids of the associated history list, task list and content type. It also holds
 * the start conditions, an enabled flag, a list of event type names and a nested kind enumeration.
 * Every property is a direct read and write of its backing field with no validation, so any
 * combination of values, including null strings, can be set in any order.
 */
using System;
using System.Collections.Generic;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
  public class Workflow2013
  {
    private string _templateName = string.Empty;
    private string _workflowName = string.Empty;
    private string _description = string.Empty;
    /// <summary>
    /// Guid fields stay Guid.Empty until a caller assigns them.
    /// </summary>
    private Guid _id = Guid.Empty;
    private string _xaml = string.Empty;
    private Guid _historyListId = Guid.Empty;
    private Guid _contentTypeId = Guid.Empty;
    private Guid _taskListId = Guid.Empty;
    /// <summary>
    /// The start and enabled flags default to false when never set.
    /// </summary>
    private bool _startOnChange;
    private bool _startManually;
    private bool _startOnCreate;
    private bool _enabled;
    /// <summary>
    /// The getter returns this same list instance, so callers adding to it change this object; the
    /// setter can replace it with another list or with null.
    /// </summary>
    private List<string> _eventTypes = new List<string>();
    /// <summary>
    /// Left unassigned, Type is List, the enumeration's first member with value zero.
    /// </summary>
    private WorkflowType _workflowType;

    public string TemplateName
    {
      get
      {
        return this._templateName;
      }
      set
      {
        this._templateName = value;
      }
    }

    public string WorkflowName
    {
      get
      {
        return this._workflowName;
      }
      set
      {
        this._workflowName = value;
      }
    }

    public string Description
    {
      get
      {
        return this._description;
      }
      set
      {
        this._description = value;
      }
    }

    public Guid Id
    {
      get
      {
        return this._id;
      }
      set
      {
        this._id = value;
      }
    }

    public string Xaml
    {
      get
      {
        return this._xaml;
      }
      set
      {
        this._xaml = value;
      }
    }

    public Guid HistoryListId
    {
      get
      {
        return this._historyListId;
      }
      set
      {
        this._historyListId = value;
      }
    }

    public Guid ContentTypeId
    {
      get
      {
        return this._contentTypeId;
      }
      set
      {
        this._contentTypeId = value;
      }
    }

    public Guid TaskListId
    {
      get
      {
        return this._taskListId;
      }
      set
      {
        this._taskListId = value;
      }
    }

    public bool StartOnChange
    {
      get
      {
        return this._startOnChange;
      }
      set
      {
        this._startOnChange = value;
      }
    }

    public bool StartManually
    {
      get
      {
        return this._startManually;
      }
      set
      {
        this._startManually = value;
      }
    }

    public bool StartOnCreate
    {
      get
      {
        return this._startOnCreate;
      }
      set
      {
        this._startOnCreate = value;
      }
    }

    public bool Enabled
    {
      get
      {
        return this._enabled;
      }
      set
      {
        this._enabled = value;
      }
    }

    public List<string> EventTypes
    {
      get
      {
        return this._eventTypes;
      }
      set
      {
        this._eventTypes = value;
      }
    }

    public WorkflowType Type
    {
      get
      {
        return this._workflowType;
      }
      set
      {
        this._workflowType = value;
      }
    }

    /// <summary>
    /// Nested in the class, so outside code names it Workflow2013.WorkflowType.
    /// </summary>
    public enum WorkflowType
    {
      List,
      Reusable,
      Site,
    }
  }
}
