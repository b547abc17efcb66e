/*
 * Exposes a pattern brush's parameters as dynamic properties, keeping per-instance overrides in a
 * case-insensitive dictionary while unset parameters fall back to the base's defaults. Sets go
 * through SetParameterValue, which stores the value and raises OnChanged. The constructors bind
 * the base and start either empty or with a copy of another instance's overrides.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;

namespace cSurveyPC.cSurvey.Design
{
  public class cPatternBrushInstance : DynamicObject
  {
    internal delegate void OnChangedEventHandler(object sender, EventArgs e);

    private cPatternBrushBase oBase;
    private Dictionary<string, object> oParameterValues;

    #region Dynamic Implementation

    /// <summary>
    /// Only names the base declares are accepted; any other name returns false, so the dynamic
    /// assignment fails at run time.
    /// </summary>
    public override bool TrySetMember(SetMemberBinder binder, object value)
    {
      if (oBase.Parameters.Contains(binder.Name))
      {
        SetParameterValue(binder.Name, value);
        return true;
      }

      return false;
    }

    public override bool TryGetMember(GetMemberBinder binder, out object result)
    {
      // A stored override wins over the default; a value set under a name is found when read with
      // any casing of that name, because of the comparer.
      if (oParameterValues.ContainsKey(binder.Name))
      {
        result = GetParameterValue(binder.Name);
        return true;
      }
      else if (oBase.Parameters.Contains(binder.Name))
      {
        result = oBase.Parameters[binder.Name].DefaultValue;
        return true;
      }
      else
      {
        result = null;
        return false;
      }
    }

    /// <summary>
    /// Lists the base's parameter names, not just the ones overridden on this instance.
    /// </summary>
    public override IEnumerable<string> GetDynamicMemberNames()
    {
      return oBase.Parameters.Select(oParameter => oParameter.Name);
    }
    #endregion

    internal event OnChangedEventHandler OnChanged;
    internal cPatternBrushBase Base { get { return oBase; } }
    internal Dictionary<string, object> ParameterValues() { return oParameterValues; }
    public object GetParameterValue(string Name)
    {
      if (oParameterValues.ContainsKey(Name))
        return oParameterValues[Name];
      else
        return oBase.Parameters[Name].DefaultValue;
    }

    /// <summary>
    /// Remove then Add replaces an existing entry; the event fires on every call, even when the
    /// value is unchanged.
    /// </summary>
    public void SetParameterValue(string Name, object Value)
    {
      if (oParameterValues.ContainsKey(Name))
        oParameterValues.Remove(Name);
      oParameterValues.Add(Name, Value);
      OnChangedEventHandler handler = OnChanged;
      if (handler != null)
        handler(this, EventArgs.Empty);
    }

    public cPatternBrushInstance(cPatternBrushInstance Instance)
    {
      this.oBase = Instance.oBase;
      oParameterValues = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
      // Each key and value is added to a new dictionary, so later overrides on either instance
      // leave the other untouched.
      foreach (var Name in Instance.ParameterValues().Keys)
        oParameterValues.Add(Name, Instance.ParameterValues()[Name]);
    }

    public cPatternBrushInstance(int ID)
    {
      // The base is looked up in the shared gallery by its ID.
      this.oBase = cPatternBrushHelper.GetGallery()[ID];
      oParameterValues = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
    }

    public cPatternBrushInstance(cPatternBrushBase Base)
    {
      this.oBase = Base;
      oParameterValues = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
    }
  }
}
