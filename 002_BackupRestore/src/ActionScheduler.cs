using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace BackupRestore
{
    /// <summary>
    /// Class representing a means of executing actions in a different thread and tracking their completion.
    /// </summary>
    public static class ActionScheduler
    {
        /// <summary>
        /// Class representing a scheduled action that will eventually take place.
        /// </summary>
        public class ActionPromise
        {
            /// <summary>
            /// Whether or not the action has been finished.
            /// This may be true because the action succeeded or because it errored out - if it errored out, Errored will be set as well
            /// </summary>
            public bool IsFinished { get; private set; }

            /// <summary>
            /// Handler for an action successfully ending
            /// </summary>
            public delegate void FinishedHandler();
            /// <summary>
            /// Event to run when an action successfully ends
            /// </summary>
            public event FinishedHandler Finished;
            /// <summary>
            /// Sets IsFinished before raising Finished, so a handler that checks the promise
            /// already sees it as finished.
            /// </summary>
            public void InvokeFinished()
            {
                IsFinished = true;
                Finished?.Invoke();
            }

            /// <summary>
            /// Handler for an action erroring out
            /// </summary>
            /// <param name="e"></param>
            public delegate void ErrorHandler(Exception e);
            /// <summary>
            /// Event to run when an action has aborted execution due to an exception
            /// </summary>
            public event ErrorHandler Errored;
            /// <summary>
            /// Errored and Finished are exclusive for one run, since RunTasks calls this only when
            /// the action or the Finished handlers throw; a throwing Finished handler therefore
            /// also raises Errored.
            /// </summary>
            public void InvokeErrored(Exception e)
            {
                // IsFinished is set on failure too, so WaitFor returns for failed actions as well
                // as successful ones.
                IsFinished = true;
                Errored?.Invoke(e);
            }
        }

        /// <summary>
        /// Locks access to the scheduled actions list to prevent cross-thread race conditions
        /// </summary>
        private static object QueueLock = new object();

        /// <summary>
        /// List of actions to perform and their corresponding ActionPromise references
        /// </summary>
        private static Queue<Tuple<Action, ActionPromise>> ScheduledActions = new Queue<Tuple<Action, ActionPromise>>();

        /// <summary>
        /// Background task that will be used to complete scheduled tasks
        /// </summary>
        private static Task ActionRunner = null;
        
        /// <summary>
        /// Schedules an action to run in the background and returns an ActionPromise that can be used to check if the action is finished and register error/completion handlers
        /// </summary>
        /// <param name="toPerform">Action to execute in the background</param>
        /// <returns>ActionPromise corresponding to the status and eventual results of the scheduled action</returns>
        public static ActionPromise ScheduleAction(Action toPerform)
        {
            ActionPromise promise = new ActionPromise();
            lock (QueueLock)
            {
                // Enqueuing and checking the runner under the same lock means an action added
                // while RunTasks is finishing is either seen by its final Any check or gets a
                // fresh runner.
                ScheduledActions.Enqueue(new Tuple<Action, ActionPromise>(toPerform, promise));
                // A new runner starts only when none exists or the previous one has ended, so at
                // most one runner drains the queue at a time and actions run in the order they
                // were enqueued.
                if (ActionRunner == null || ActionRunner.IsCanceled || ActionRunner.IsCompleted || ActionRunner.IsFaulted)
                    ActionRunner = Task.Factory.StartNew(RunTasks);
            }
            return promise;
        }

        /// <summary>
        /// Checks to see if the scheduler has determined that any actions are waiting for completion
        /// </summary>
        public static bool HasScheduledActions
        {
            get
            {
                lock (QueueLock)
                {
                    // The queue is emptied before an action runs, so this can be false while the
                    // last dequeued action is still running.
                    return ScheduledActions.Any();
                }
            }
        }

        /// <summary>
        /// Executes scheduled actions as they arrive in the scheduled action list
        /// </summary>
        private static void RunTasks()
        {
            // The queue is checked under the lock before the loop, so an empty queue ends the
            // runner at once without dequeuing.
            bool hasAction = false;
            lock (QueueLock)
            {
                hasAction = ScheduledActions.Any();
            }

            while (hasAction)
            {
                Tuple<Action, ActionPromise> toRun = null;

                lock (QueueLock)
                {
                    // Dequeue happens inside the lock so it cannot interleave with
                    // ScheduleAction's Enqueue from another thread.
                    toRun = ScheduledActions.Dequeue();
                }

                try
                {
                    // The action runs outside the lock, so callers can schedule more work while it
                    // executes.
                    toRun.Item1(); // the action
                    toRun.Item2.InvokeFinished(); // the action's finish notifier    
                    
                }
                catch (Exception e)
                {
                    toRun.Item2?.InvokeErrored(e);
                }

                // The emptiness check is repeated under the lock after each action; once it
                // reports empty the runner is cleared and the loop exits, letting the next
                // ScheduleAction start a new runner.
                lock (QueueLock)
                {
                    hasAction = ScheduledActions.Any();
                    if (!hasAction)
                        ActionRunner = null;
                }
            }
        }

        /// <summary>
        /// Causes the calling thread to spin while waiting for the specified action to complete
        /// </summary>
        public static void WaitFor(ActionPromise action)
        {
            while (!action.IsFinished) ; // spin
        }

        /// <summary>
        /// Causes the calling thread to spin while waiting for the specified actions to complete
        /// </summary>
        public static void WaitFor(IEnumerable<ActionPromise> actions)
        {
            while (!actions.All(a => a.IsFinished)) ; // spin
        }

        /// <summary>
        /// Causes the calling thread to spin while waiting for the all scheduled actions to complete
        /// </summary>
        public static void WaitForAll()
        {
            while (HasScheduledActions || ActionRunner?.IsCompleted == false) ; // spin
        }

    }
}
