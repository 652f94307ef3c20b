/*
 * Connects .NET event handlers to a COM chart object's connection-point events, and defines two
 * integer enums. _DBchartEvents_EventProvider wraps the IConnectionPointContainer given to its
 * constructor. The first add_ call of any kind looks up one connection point by a fixed interface
 * ID. Each add_ call then advises a new sink helper and stores the returned cookie and the handler
 * in one shared list. Each remove_ call finds the first helper holding an equal delegate of its
 * event kind and unadvises that helper's cookie; once the last helper of any kind is gone, the
 * connection point is released so the next add_ starts over. Every add_ and remove_ call locks the
 * instance, so the list and the connection-point field change under one lock.
 */
namespace BchartLib {
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// Integer enum whose two members have the explicit values 0 and 1; the numbers are what cross
    /// the interop boundary, so renumbering them changes the meaning seen by the other side.
    /// </summary>
    public enum AllowDialogBox {
        
        bcDlgOff = 0,
        
        bcDlgOn = 1,
    }
    /// <summary>
    /// Three-member enum with the explicit values 0, 1 and 2, kept explicit for the same interop
    /// reason as the enum above.
    /// </summary>
    public enum ActivateCrvMode {
        
        bcAcmCode = 0,
        
        bcAcmUser = 1,
        
        bcAcmDelete = 2,
    }
    
    internal sealed partial class _DBchartEvents_EventProvider : _DBchartEvents_Event, IDisposable
    {
      /// <summary>
      /// Set once by the constructor's cast and read only by Init to locate the event connection
      /// point.
      /// </summary>
      private IConnectionPointContainer m_ConnectionPointContainer;
      /// <summary>
      /// One list shared by every event kind; each entry is a sink helper carrying one cookie and
      /// one delegate. It is null before the first add_ and after the last remove_, which is what
      /// the remove_ methods test to return early.
      /// </summary>
      private ArrayList m_aEventSinkHelpers;
      /// <summary>
      /// Null until the first add_ call and again after the last helper is removed; the add_
      /// methods test it to decide whether Init must run.
      /// </summary>
      private IConnectionPoint m_ConnectionPoint;

      /// <summary>
      /// Looks up the connection point and starts an empty helper list. It is called only from add_
      /// methods, under the lock, and only while m_ConnectionPoint is null.
      /// </summary>
      private void Init()
      {
        IConnectionPoint _ConnectionPoint = null;
        // Interface ID of the event interface, built from a fixed 16-byte array as the
        // Guid(byte[]) constructor requires.
        Guid _uuid = new Guid(new byte[] {
                    0x78, 0x10, 0x07, 0xCB, 0x43, 0x96, 0xD4, 0x11, 0xA3, 0x79, 0x8A, 0x4F,
                    0xBC, 0x9E, 0x05, 0x4E });
        // The ComTypes declaration returns void, so a failing HRESULT arrives as an exception. In
        // that case m_ConnectionPoint stays null and the next add_ call retries Init.
        this.m_ConnectionPointContainer.FindConnectionPoint(ref _uuid, out _ConnectionPoint);
        this.m_ConnectionPoint = _ConnectionPoint;
        // The two fields are set here and cleared together in remove_, so replacing the list at
        // this point never drops a helper that is still advised.
        this.m_aEventSinkHelpers = new ArrayList();
      }

      /// <summary>
      /// Gives the handler its own COM connection: a new sink helper is advised apart from all
      /// others. Adding the same delegate twice creates two connections and two list entries, and
      /// each needs its own remove call.
      /// </summary>
      public void add_DlgBoxChange(_DBchartEvents_DlgBoxChangeEventHandler handler)
      {
        // Locks the instance so Init, Advise and the list update happen as one step against
        // concurrent add_ and remove_ calls on any event.
        lock (this)
        {
          // Lazy setup: the connection point is fetched only when the first handler of any kind
          // arrives.
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          // Advise registers the sink with the source object and returns the cookie that Unadvise
          // later needs. If Advise throws, the helper is never added to the list below, so the
          // list holds only advised sinks.
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          // Only this one delegate field is filled in, so the helper serves just the DlgBoxChange
          // event kind, and remove_DlgBoxChange can find it by that field.
          sinkHelper.m_DlgBoxChangeDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Undoes one add_DlgBoxChange. It scans the shared list for the first helper whose
      /// DlgBoxChange delegate equals handler, and does nothing if none matches or if nothing is
      /// attached.
      /// </summary>
      public void remove_DlgBoxChange(_DBchartEvents_DlgBoxChangeEventHandler handler)
      {
        lock (this)
        {
          // Null means no handler of any kind is attached, either before the first add_ or after
          // the last remove_ released everything.
          if (this.m_aEventSinkHelpers == null)
            return;
          // Count is read once before the loop. The loop exits right after its single RemoveAt, so
          // the shrinking list never shifts an index that is still in use.
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            // Helpers for other event kinds have this field null and are skipped. Delegate.Equals
            // compares target and method, so a new delegate built from the same method and
            // instance still matches.
            if (aEventSinkHelper.m_DlgBoxChangeDelegate != null && aEventSinkHelper.m_DlgBoxChangeDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              // Disconnects only this helper's sink, using the cookie saved from its own Advise
              // call.
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              // count was taken before the removal, so count <= 1 means this helper was the only
              // entry and the list is now empty. Example: with one MouseDown and one Zoom handler,
              // count is 2, so removing either keeps the connection point; removing the other one
              // afterwards sees count 1 and releases it.
              if (count <= 1)
              {
                // Drops the runtime wrapper's reference to the connection point. Nulling both
                // fields afterwards makes the next add_ call run Init again for a fresh connection
                // point.
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Same steps as add_DlgBoxChange, with the handler stored in the CustomMenu slot. The helper
      /// joins the shared list, so it counts toward keeping the connection point alive for every
      /// event kind.
      /// </summary>
      public void add_CustomMenu(_DBchartEvents_CustomMenuEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_CustomMenuDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Only the CustomMenu field is compared, so the same delegate object attached under a
      /// different event is never removed here.
      /// </summary>
      public void remove_CustomMenu(_DBchartEvents_CustomMenuEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_CustomMenuDelegate != null && aEventSinkHelper.m_CustomMenuDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Each call costs one Advise round trip and one list entry; the cookie recorded on the
      /// helper is the only link back to this registration.
      /// </summary>
      public void add_PlotAreaResize(_DBchartEvents_PlotAreaResizeEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_PlotAreaResizeDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Linear scan of the shared list: with n helpers of all kinds attached, it inspects at most
      /// n entries and stops at the first match.
      /// </summary>
      public void remove_PlotAreaResize(_DBchartEvents_PlotAreaResizeEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_PlotAreaResizeDelegate != null && aEventSinkHelper.m_PlotAreaResizeDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                // Reached only when this was the last helper of any kind, not merely the last
                // PlotAreaResize handler.
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a ScaleChange handler through its own advised sink, creating the connection point
      /// first if no handler of any kind is attached.
      /// </summary>
      public void add_ScaleChange(_DBchartEvents_ScaleChangeEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_ScaleChangeDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Removing a handler that was never added leaves the list, every cookie and the connection
      /// point unchanged.
      /// </summary>
      public void remove_ScaleChange(_DBchartEvents_ScaleChangeEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_ScaleChangeDelegate != null && aEventSinkHelper.m_ScaleChangeDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Registers a DlgBoxShow handler; the shared lock makes it safe to call alongside removals
      /// of other event kinds on other threads.
      /// </summary>
      public void add_DlgBoxShow(_DBchartEvents_DlgBoxShowEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_DlgBoxShowDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// With duplicate registrations, the earliest-added matching helper is removed first, because
      /// the scan starts at index 0.
      /// </summary>
      public void remove_DlgBoxShow(_DBchartEvents_DlgBoxShowEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_DlgBoxShowDelegate != null && aEventSinkHelper.m_DlgBoxShowDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a Zoom handler; like every add_ method, it keeps no check against duplicates, so
      /// each call adds one more advised sink.
      /// </summary>
      public void add_Zoom(_DBchartEvents_ZoomEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_ZoomDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Detaches one Zoom registration; further registrations of the same delegate stay advised
      /// until removed one by one.
      /// </summary>
      public void remove_Zoom(_DBchartEvents_ZoomEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_ZoomDelegate != null && aEventSinkHelper.m_ZoomDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Registers an ActivateCrv handler by advising a new sink and storing its cookie and
      /// delegate in the shared list.
      /// </summary>
      public void add_ActivateCrv(_DBchartEvents_ActivateCrvEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_ActivateCrvDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Undoes one ActivateCrv registration; if it empties the list, the connection point is
      /// released for all event kinds.
      /// </summary>
      public void remove_ActivateCrv(_DBchartEvents_ActivateCrvEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_ActivateCrvDelegate != null && aEventSinkHelper.m_ActivateCrvDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a MouseDown handler through a dedicated sink helper whose only filled delegate
      /// field is the MouseDown one.
      /// </summary>
      public void add_MouseDown(_DBchartEvents_MouseDownEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_MouseDownDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Matches only on the MouseDown field, so MouseUp and MouseMove helpers holding the same
      /// delegate are left in place.
      /// </summary>
      public void remove_MouseDown(_DBchartEvents_MouseDownEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_MouseDownDelegate != null && aEventSinkHelper.m_MouseDownDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a MouseUp handler; the lock covers the lazy Init as well, so two threads adding
      /// at once never look up the connection point twice.
      /// </summary>
      public void add_MouseUp(_DBchartEvents_MouseUpEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_MouseUpDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Detaches the first matching MouseUp helper and unadvises its cookie before any release of
      /// the connection point.
      /// </summary>
      public void remove_MouseUp(_DBchartEvents_MouseUpEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_MouseUpDelegate != null && aEventSinkHelper.m_MouseUpDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a MouseMove handler through a new advised sink, with Init run first if nothing is
      /// attached yet.
      /// </summary>
      public void add_MouseMove(_DBchartEvents_MouseMoveEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_MouseMoveDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Removes one MouseMove registration; a null handler never matches, because a stored
      /// delegate is compared only when it is non-null.
      /// </summary>
      public void remove_MouseMove(_DBchartEvents_MouseMoveEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_MouseMoveDelegate != null && aEventSinkHelper.m_MouseMoveDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a MouseDblClk handler, recording the Advise cookie on the helper before the
      /// helper is added to the list.
      /// </summary>
      public void add_MouseDblClk(_DBchartEvents_MouseDblClkEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_MouseDblClkDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Detaches one MouseDblClk registration, releasing the connection point when that empties
      /// the shared list.
      /// </summary>
      public void remove_MouseDblClk(_DBchartEvents_MouseDblClkEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_MouseDblClkDelegate != null && aEventSinkHelper.m_MouseDblClkDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a CursorMove handler through its own sink helper and cookie.
      /// </summary>
      public void add_CursorMove(_DBchartEvents_CursorMoveEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_CursorMoveDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Removes the first CursorMove helper whose delegate equals handler; the remaining helpers
      /// keep their positions and cookies.
      /// </summary>
      public void remove_CursorMove(_DBchartEvents_CursorMoveEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_CursorMoveDelegate != null && aEventSinkHelper.m_CursorMoveDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a KeyDown handler, advising a new sink under the same lock as every other add_
      /// and remove_ call.
      /// </summary>
      public void add_KeyDown(_DBchartEvents_KeyDownEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_KeyDownDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Undoes one KeyDown registration, matching only the KeyDown delegate field.
      /// </summary>
      public void remove_KeyDown(_DBchartEvents_KeyDownEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_KeyDownDelegate != null && aEventSinkHelper.m_KeyDownDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a KeyPress handler; the helper stays advised until the matching remove_KeyPress
      /// call unadvises it.
      /// </summary>
      public void add_KeyPress(_DBchartEvents_KeyPressEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_KeyPressDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Detaches one KeyPress registration and, if it was the last helper, releases and clears the
      /// connection point and the list.
      /// </summary>
      public void remove_KeyPress(_DBchartEvents_KeyPressEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_KeyPressDelegate != null && aEventSinkHelper.m_KeyPressDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Attaches a KeyUp handler through a new advised sink stored in the shared list.
      /// </summary>
      public void add_KeyUp(_DBchartEvents_KeyUpEventHandler handler)
      {
        lock (this)
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          _DBchartEvents_SinkHelper sinkHelper = new _DBchartEvents_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
          sinkHelper.m_dwCookie = pdwCookie;
          sinkHelper.m_KeyUpDelegate = handler;
          this.m_aEventSinkHelpers.Add(sinkHelper);
        }
      }

      /// <summary>
      /// Undoes one KeyUp registration, using the same find-first, unadvise and release-when-empty
      /// steps as the other remove_ methods.
      /// </summary>
      public void remove_KeyUp(_DBchartEvents_KeyUpEventHandler handler)
      {
        lock (this)
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            _DBchartEvents_SinkHelper aEventSinkHelper = (_DBchartEvents_SinkHelper) this.m_aEventSinkHelpers[index];
            if (aEventSinkHelper.m_KeyUpDelegate != null && aEventSinkHelper.m_KeyUpDelegate.Equals(handler))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
                break;
              }
              break;
            }
          }
        }
      }

      /// <summary>
      /// Only stores the container. The cast throws InvalidCastException at this point if the
      /// object lacks IConnectionPointContainer, and no COM connection is made until the first add_
      /// call.
      /// </summary>
      public _DBchartEvents_EventProvider(object container)
      {
        this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container;
      }

      public void Dispose()
      {
        // Calls Finalize through reflection. MethodInfo.Invoke on this virtual method dispatches
        // to the instance's most derived override, so any finalization logic runs at once.
        typeof(object).GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
        // Keeps the garbage collector from running the finalizer a second time later.
        GC.SuppressFinalize(this);
      }
    }
}
