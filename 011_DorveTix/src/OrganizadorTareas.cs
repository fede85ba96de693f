/*
 * Keeps an in-memory map of scheduled tasks, keyed by code, in step with the Tareas table and one
 * shared Quartz scheduler. Each reload reads every row into a fresh map. It then stops and drops
 * tasks whose code is gone, starts new ones, and replaces stored tasks whose settings changed.
 * Rows flagged for immediate execution are launched on their own thread and the flag is cleared in
 * the table. Notify starts such a reload on a new thread, while tasks call GetScheduler,
 * GetSynchroEvent and the running-state queries to register jobs and coordinate with each other.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Quartz;
using Quartz.Impl;
using RemotableObjects;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace DorveTix
{
    public class OrganizadorTareas : IObserver
    {
        /// <summary>
        /// Created unsignalled; each task sets it when its process ends, which wakes tasks looping
        /// in Execute until their EsperarPor tasks finish.
        /// </summary>
        private ManualResetEvent SynchroEvent;
        private IScheduler Scheduler;

        /// <summary>
        /// Holds the result of the last successful reload; only Update writes it, under the
        /// instance lock, while GetTarea and IsRunning read it without that lock.
        /// </summary>
        Dictionary<int, TareaProgramada> Tareas = new Dictionary<int, TareaProgramada>();

        public OrganizadorTareas()
        {
            // Started here, so jobs that tasks add later through Start fire as soon as their
            // triggers come due.
            SynchroEvent = new ManualResetEvent(false);

            // Construct our scheduler factory
            ISchedulerFactory schedFact = new StdSchedulerFactory();

            // Get scheduler
            Scheduler = schedFact.GetScheduler();

            // Start only starts the scheduler after its initial start-up,
            // after invoking the Shutdown() method, it can no longer be
            // Started!
            Scheduler.Start();
        }

        public ManualResetEvent GetSynchroEvent()
        {
            return SynchroEvent;
        }

        public IScheduler GetScheduler()
        {
            return Scheduler;
        }

        /// <summary>
        /// Synchronized locks on the instance, so reload threads started by Notify run one after
        /// another.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void Update()
        {
            // The new rows go into a separate map first, so a failed read leaves Tareas as it was.
            Dictionary<int, TareaProgramada> refresco = new Dictionary<int,TareaProgramada>();
            TareaProgramada tarea;

            try
            {
                using (SqlConnection Conexion = new SqlConnection(DorveTix.GetConnectionString()))
                {
                    Conexion.Open();

                    using (SqlCommand Comando = new SqlCommand("SELECT * FROM Tareas", Conexion))
                    {
                        using (SqlDataReader queryResult = Comando.ExecuteReader())
                        {
                            if (queryResult != null)
                            {
                                while (queryResult.Read())
                                {
                                    // A NULL text column yields an empty string here rather than
                                    // null, while a NULL code or flag column makes the conversion
                                    // throw and aborts the whole read.
                                    tarea = new TareaProgramada(Convert.ToInt32(queryResult["Codigo"]), queryResult["Comando"].ToString(), Convert.ToBoolean(queryResult["Programada"]),
                                        queryResult["Patron_Plan"].ToString(), queryResult["Cancelar_Por"].ToString(), queryResult["Esperar_Por"].ToString(), Convert.ToBoolean(queryResult["Ejecucion_Inmediata"]));
                                    // A duplicate code makes Add throw, which lands in the catch
                                    // below and abandons the reload.
                                    refresco.Add(tarea.Codigo, tarea);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.StackTrace);
                // Returning here leaves every current task and its scheduled job untouched.
                return;
            }

            // Actualizo la lista de tareas eliminando aquellas que se han eliminado de la BDD.
            Boolean flag;
            // Removals are collected first because a Dictionary cannot be changed while it is
            // being enumerated.
            List<TareaProgramada> toRemove = new List<TareaProgramada>();
            foreach (TareaProgramada tareaProgramada in Tareas.Values)
            {
                flag = false;

                // Only the code is matched here; stored tasks whose settings changed are handled
                // by the next loop.
                foreach (TareaProgramada temp in refresco.Values)
                {
                    if (tareaProgramada.Codigo == temp.Codigo)
                        flag = true;
                }

                if (!flag)
                {
                    // Stop deletes the Quartz job and its triggers; a process already started by
                    // this task keeps running.
                    tareaProgramada.Stop();
                    toRemove.Add(tareaProgramada);
                }
            }

            foreach (TareaProgramada delTask in toRemove)
            {
                Tareas.Remove(delTask.Codigo);
            }
            

            // Añado nuevas tareas y actualizo las ya existentes.
            foreach (TareaProgramada tareaProgramada in refresco.Values)
            {
                // The immediate run starts before the flag is cleared in the database; refreshes
                // run one at a time, so only a failed clear lets a later refresh start it again.
                if (tareaProgramada.EjecucionInmediata)
                {
                    // Runs on the object just read from the row, whose AlterEgo is itself, so this
                    // run records its running state on that object.
                    Thread tReal = new Thread(tareaProgramada.Execute); 
                    tReal.Start();
                    tareaProgramada.EjecucionInmediata = false;
                    try
                    {
                        using (SqlConnection Conexion = new SqlConnection(DorveTix.GetConnectionString()))
                        {
                            Conexion.Open();

                            using (SqlCommand Comando = new SqlCommand("UPDATE Tareas SET Ejecucion_Inmediata = 0 WHERE Codigo = @codigo", Conexion))
                            {
                                Comando.Parameters.AddWithValue("@codigo", tareaProgramada.Codigo);
                                Comando.ExecuteNonQuery();
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        Console.WriteLine("Update EjecucionInmediata" + e.Message);
                    }
                }

                TareaProgramada value = null;
                // Equivalence ignores Codigo and EjecucionInmediata, so a row that differs only in
                // the immediate flag keeps the stored object.
                if (Tareas.TryGetValue(tareaProgramada.Codigo, out value))
                {
                    // Existe la tarea
                    if (!tareaProgramada.IsEquivalent(value))
                    {
                        // Son diferentes -> se actualiza
                        value.Stop();
                        // Stop has to come first: Start reuses the job key and the trigger names
                        // trigger0, trigger1 and so on, which would collide with the old job's
                        // triggers if they were still present.
                        tareaProgramada.Start();// Lanza la ejecución de la tarea con los nuevos datos

                        Tareas.Remove(value.Codigo);
                        Tareas.Add(tareaProgramada.Codigo, tareaProgramada);
                    }
                }
                else
                {
                    // No existe, es neueva -> Se añade.
                    tareaProgramada.Start();
                    Tareas.Add(tareaProgramada.Codigo, tareaProgramada);
                }
            }
        }

        public void Shutdown()
        {
            // A Quartz scheduler cannot be restarted after Shutdown, so no task can be scheduled
            // by this organizer afterwards.
            Scheduler.Shutdown();
        } 
        

        /// <summary>
        /// Scheduler firings use this to find the current object for a code; it returns null once
        /// the code has been removed by a reload.
        /// </summary>
        public TareaProgramada GetTarea(int codigoTarea)
        {
            TareaProgramada tarea = null;

            if(Tareas.TryGetValue(codigoTarea, out tarea))
                return tarea;
            return null;
        }

        public bool IsRunning(int codigoTarea)
        {
            TareaProgramada tarea = null;
            // An unknown code counts as not running.
            return Tareas.TryGetValue(codigoTarea, out tarea) ? tarea.IsRunning() : false;
        }

        public bool IsRunningEvery(int[] codigosTarea)
        {
            // A null list counts as false, but an empty array passes the loop and returns true.
            if (codigosTarea == null)
                return false;
            
            for (int i = 0; i < codigosTarea.Length; i++)
            {
                if (!IsRunning(codigosTarea[i]))
                    return false;
            }

            return true;
        }

        public bool IsRunningAny(int[] codigosTarea)
        {
            // Null or empty input returns false. A CancelarPor or EsperarPor value that fails to
            // parse also arrives here as null, so that task neither cancels nor waits.
            if (codigosTarea == null)
                return false;

            for (int i = 0; i < codigosTarea.Length; i++)
            {
                if (IsRunning(codigosTarea[i]))
                    return true;
            }

            return false;
        }

        public void PrintInfo()
        {
            foreach (string group in Scheduler.GetJobGroupNames())
            {
                // enumerate each job in group
                foreach (JobKey name in Scheduler.GetJobKeys(Quartz.Impl.Matchers.GroupMatcher<JobKey>.GroupEquals(group)))
                {
                    IList<ITrigger> myTrigs = Scheduler.GetTriggersOfJob(name);

                    // Only the next fire time of the job's first trigger is printed.
                    DateTimeOffset? utl = myTrigs[0].GetNextFireTimeUtc();

                    Console.WriteLine("Job: " + name + " Group: " + group + " - " + utl);
                }
            }
        }

        //                ////
        // OBSERVER METHODS ////
        //                ////
        public void Notify(String text)
        {
            // Only this exact message triggers a reload. The reload runs on its own thread, so the
            // remoting caller does not wait on it, and close notifications reload one at a time.
            if (text.Equals("DorveTix"))
            {
                Thread tReal = new Thread(Update);
                tReal.Start();
            }
        }
    }
}
