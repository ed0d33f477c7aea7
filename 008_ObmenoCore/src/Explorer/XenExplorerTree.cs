/*
 * Builds a flat list of root nodes that describe a Xen pool through XenAPI. Prepare logs in with
 * the stored credentials, then queries the pool, hosts, VMs, VDIs, SRs and tasks in turn. For each
 * it appends one node per object, or one summary node per group, to Roots. The expected order is
 * to construct the tree, subscribe to the events, call Prepare, then read Roots. Because _roots is
 * never cleared, calling Prepare again appends a second set of nodes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using XenAPI;

namespace Obmeno.Core.Explorer
{
    public class XenExplorerTree
    {
        #region Events
        /// <summary>
        /// StartScan is raised before each of the six query sections and EndScan after each one. If
        /// a section throws part-way, its EndScan is skipped.
        /// </summary>
        public event EventHandler<EventArgs> StartScan;
        public event EventHandler<EventArgs> EndScan;
        #endregion

        #region Private Fields

        private string _server;
        private int _port;
        private string _userName;
        private string _password;
        /// <summary>
        /// Prepare fills this list, and Roots exposes it directly.
        /// </summary>
        private List<BaseBinder> _roots;
        #endregion
        #region Constructors
        public XenExplorerTree(string sServer, int iPort, string sUserName, string sPassword)
        {
            _server = sServer;
            _port = iPort;
            _userName = sUserName;
            _password = sPassword;
            _roots = new List<BaseBinder>();
        }

        #endregion

        #region Public Methods

        public void Prepare()
        {
            // Each call opens a new session. A failed login throws before any event is raised.
            Session session = new Session(_server, _port);
            session.login_with_password(_userName, _password);

            #region Pool
            // The pool and host sections swallow their exceptions, so a failure there only drops
            // those nodes. A failure in any later section propagates out of Prepare and leaves
            // _roots partially filled.
            try {
                StartScan?.Invoke(this, new EventArgs());
                // First() takes the first pool returned and throws if there is none, and the catch
                // below absorbs that.
                var pool = Pool.get_all(session).First();
                var pool_detail = Pool.get_record(session, pool);
                // The reference is copied into the record, so the node holds the record together
                // with its reference.
                pool_detail.opaque_ref = pool;
                _roots.Add(new GenericPropertyItem(session, "Pool", pool_detail.name_label, pool_detail.name_description, pool_detail));
                EndScan?.Invoke(this, new EventArgs());
            }catch(Exception e) { }
            #endregion

            #region Host
            try {
                StartScan?.Invoke(this, new EventArgs());
                var hosts = Host.get_all(session);
                foreach (var item in hosts)
                {
                    var host = Host.get_record(session, item);
                    host.opaque_ref = item;
                    _roots.Add(new GenericPropertyItem(session, "Host", host.name_label, host.name_description, host));
                }
                EndScan?.Invoke(this, new EventArgs());
            }
            catch (Exception e) { }
            #endregion

            #region VMS
            StartScan?.Invoke(this, new EventArgs());
            var all = VM.get_all_records(session);

            // The filters are not mutually exclusive: a record flagged as both template and
            // snapshot appears in both the Templates and Snapshots groups. Ordinary VMs exclude
            // all three flags.
            var domains = all.Where(v => v.Value.is_control_domain).Select(v => v.Value).ToList();
            // Group nodes carry a count label, for example three control domains give "3 Items",
            // and an empty description.
            _roots.Add(new GenericPropertyItem(session, "Control Domains", $"{domains.Count()} Items", "", domains));

            var objs = all.Where(v => !v.Value.is_a_template && !v.Value.is_a_snapshot && !v.Value.is_control_domain).Select(v => v.Value).ToList();
            _roots.Add(new GenericPropertyItem(session, "Virtual Machines", $"{objs.Count()} Items", "", objs));

            var vms = all.Where(v => v.Value.is_a_template).Select(v => v.Value).ToList();
            _roots.Add(new GenericPropertyItem(session, "Templates", $"{vms.Count()} Items", "", vms));

            var snaps = all.Where(v => v.Value.is_a_snapshot).Select(v => v.Value).ToList();
            _roots.Add(new GenericPropertyItem(session, "Snapshots", $"{snaps.Count()} Items", "", snaps));
            EndScan?.Invoke(this, new System.EventArgs());
            #endregion

            #region VDIs
            StartScan?.Invoke(this, new EventArgs());
            var vdis = VDI.get_all(session);
            // VDIs are added as a list of references only, with no records fetched, unlike SRs and
            // hosts.
            _roots.Add(new GenericPropertyItem(session, "Virtual Disk Images", $"{vdis.Count} Items", "", vdis));
            EndScan?.Invoke(this, new EventArgs());
            #endregion

            #region SRs
            StartScan?.Invoke(this, new EventArgs());
            var srs = SR.get_all(session);
            foreach (var item in srs)
            {
                var sr = SR.get_record(session, item);
                sr.opaque_ref = item;
                _roots.Add(new GenericPropertyItem(session, "SR", sr.name_label, sr.name_description, sr));
            }

            EndScan?.Invoke(this, new EventArgs());
            #endregion

            #region Tasks
            StartScan?.Invoke(this, new EventArgs());
            var tasks = Task.get_all(session);
            foreach (var item in tasks)
            {
                var tsk = Task.get_record(session, item);
                tsk.opaque_ref = item;
                // Here Task resolves to XenAPI.Task through the XenAPI using directive, not to a
                // threading task.
                _roots.Add(new TaskItem<Task>(session, tsk));
            }
            EndScan?.Invoke(this, new EventArgs());
            #endregion
        }
        #endregion

        #region Public Properties
        public List<BaseBinder> Roots => _roots;
        #endregion
    }
}
