/*
 * Long-running task: initialized with a document, run, reporting progress, recording success or an
 * error.
 */
using System;
using Evdavik.BaseData;

namespace Evdavik.BaseData
{
  public interface ILengthyOperation
  {
    event ProgressEventHandler ProgressEvent;  
    void OnProgress(float progress);
    void Init(IDocument doc);
    void run();
    bool successfull { get; }
    void SetError(Exception ex);
  }
}
